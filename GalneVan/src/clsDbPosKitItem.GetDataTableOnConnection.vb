' Reads rows of the PosKitItem table into typed ADO.NET containers: a clsDsPosKitItem dataset, a
' clsDtPosKitItem table or a single clsDrPosKitItem row. Every method builds the same
' thirteen-column SELECT and may add a WHERE clause, an ORDER BY or both. It then runs the text
' through a SqlDataAdapter with a 60-second timeout. Filters come from SqlParameter objects whose
' names double as column names and are joined with AND; the "Like" variants use LIKE for string
' values. Only GetRecordLike opens its own connection, from g_strConnectionString; the others run
' on a connection the caller supplies. Every failure except ThreadAbortException is passed to
' TraceObject and rethrown wrapped in an ApplicationException.
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosKitItem

#Region " GetRecord Functions (Data Row returned) "
    ''' <summary>
    ''' Returns a whole typed dataset rather than a table or row, with the rows placed in its
    ''' "PosKitItem" table. String-valued parameters are matched with LIKE and all other values with
    ''' =. Passing no parameters leaves the WHERE clause off, so every row of the table is loaded.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosKitItem
        ' The trace object spans the whole call, so both catch blocks below can report the
        ' exception to it before anything leaves the method.
        Using objTrace As New TraceObject


            Try
                Dim ds As clsDsPosKitItem

                ' Collects one condition per parameter; the conditions are later joined with " AND
                ' ", so a row must satisfy every one of them.
                Dim astrWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    ' The column name is taken from the parameter name, so "@ProductCode" filters
                    ' on [ProductCode]. A name without the leading '@' is rejected here, and the
                    ' exception is then wrapped by the general catch below.
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' A String value, for example "@ProductCode" holding "AB%", gives
                    ' "[ProductCode] LIKE @ProductCode" and matches every code starting with AB.
                    ' The caller supplies the wildcards. A string with no % or _ behaves like an
                    ' exact match. A Guid, number, Nothing or DBNull value takes the = branch
                    ' instead.
                    If TypeOf (sp.Value) Is String Then
                        ' Trim("@") strips '@' from both ends of the name, and the result is
                        ' wrapped in brackets. The name must therefore be spelled exactly as the
                        ' column, or SQL Server reports an invalid column.
                        astrWhere.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        astrWhere.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next

                ' Two parameters @PosKitID and @ProductGrade give " WHERE [PosKitID] = @PosKitID
                ' AND [ProductGrade] = @ProductGrade". With no parameters the query stays
                ' unfiltered.
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' Unlike the other methods in this file, this one owns its connection: it opens
                ' and disposes it within the call, so the caller needs none.
                Using scConn As New SqlClient.SqlConnection(g_strConnectionString)
                    scConn.Open()

                    Using scComm As New SqlClient.SqlCommand(strSQL, scConn)
                        scComm.CommandTimeout = 60
                        ' The caller's SqlParameter objects themselves are attached to this
                        ' command. ADO.NET allows a parameter in only one collection at a time, so
                        ' callers should build fresh parameters for each call rather than reuse
                        ' ones passed before.
                        scComm.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)
                            ds = New clsDsPosKitItem
                            ' Fill loads into the dataset's table named "PosKitItem" so that the
                            ' typed table inside clsDsPosKitItem receives the rows.
                            sdaAdapter.Fill(ds, "PosKitItem")
                        End Using
                    End Using
                    scConn.Close()
                End Using

                GetRecordLike = ds

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other error, including the '@' check above, reaches the caller as an
                ' ApplicationException, with the original exception kept as its inner exception.
                Throw New ApplicationException("clsDbPosKitItem.GetRecord: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the unfiltered SELECT and returns only the first row received. The SQL has no ORDER BY,
    ''' so which row comes first is up to the server. It returns Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As clsDbPosKitItem.clsDrPosKitItem
        Using objTrace As New TraceObject
            Dim dr As clsDbPosKitItem.clsDrPosKitItem = Nothing

            Try
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

                Using scComm As New SqlClient.SqlCommand(strSQL, scConnection)
                    scComm.CommandTimeout = 60

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)

                        Using dt As New clsDbPosKitItem.clsDtPosKitItem
                            ' Fill opens the caller's connection if it is closed and closes it
                            ' again afterwards; an already open connection is left open. Callers
                            ' may therefore pass either state.
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' The typed table creates its rows as clsDrPosKitItem, which is
                                ' why the cast of the first row succeeds.
                                dr = CType(dt.Rows(0), clsDbPosKitItem.clsDrPosKitItem)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.GetDataRow: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try

            ' dr keeps its initial Nothing when no row came back. On any exception the method
            ' leaves through the catch blocks before reaching this assignment.
            GetDataRow = dr

        End Using
    End Function
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosKitItem.clsDrPosKitItem
        Using objTrace As New TraceObject
            Dim dr As clsDbPosKitItem.clsDrPosKitItem = Nothing

            Try
                Dim astrWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' No LIKE here, so a String value such as "AB%" is compared literally and
                    ' matches only a column holding exactly "AB%".
                    astrWhere.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                Next

                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using scComm As New SqlClient.SqlCommand(strSQL, scConnection)
                    scComm.CommandTimeout = 60
                    ' The same rule applies as for the other methods that add the caller's
                    ' parameters: these objects join this command's collection.
                    scComm.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)

                        Using dt As New clsDbPosKitItem.clsDtPosKitItem
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                dr = CType(dt.Rows(0), clsDbPosKitItem.clsDrPosKitItem)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.GetDataRow: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try

            GetDataRow = dr

        End Using
    End Function

    ''' <summary>
    ''' The single-row counterpart of GetRecordLike: strings use LIKE, other values use =. It
    ''' returns the first matching row, or Nothing when none match, using the caller's connection.
    ''' With several LIKE matches and no ORDER BY, which one is first is not fixed.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosKitItem.clsDrPosKitItem
        Using objTrace As New TraceObject

            Dim dr As clsDbPosKitItem.clsDrPosKitItem = Nothing

            Try
                Dim astrWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' For example, "@ProductCode" = "A_1" gives "[ProductCode] LIKE @ProductCode",
                    ' where _ matches any single character. A Guid value for "@PosKitID" gives
                    ' "[PosKitID] = @PosKitID".
                    If TypeOf (sp.Value) Is String Then
                        astrWhere.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        astrWhere.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using scComm As New SqlClient.SqlCommand(strSQL, scConnection)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)

                        Using dt As New clsDbPosKitItem.clsDtPosKitItem
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                dr = CType(dt.Rows(0), clsDbPosKitItem.clsDrPosKitItem)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.GetDataRow: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try

            GetDataRowLike = dr

        End Using
    End Function

    ''' <summary>
    ''' Fetches a row by its PosKitItemID. The WHERE clause is fixed in the SQL text, so no
    ''' parameter-name checks are needed, and the result is Nothing when no row has that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPosKitItemID As System.Guid) As clsDbPosKitItem.clsDrPosKitItem
        Using objTrace As New TraceObject
            Dim dr As clsDbPosKitItem.clsDrPosKitItem = Nothing

            Try
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"

                Using scComm As New SqlClient.SqlCommand(strSQL, scConnection)
                    scComm.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the System.Guid value, so the ID is
                    ' sent as a uniqueidentifier. Guid.Empty is sent like any other value and
                    ' simply matches no row unless one has that ID.
                    scComm.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)

                        Using dt As New clsDbPosKitItem.clsDtPosKitItem
                            sdaAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                dr = CType(dt.Rows(0), clsDbPosKitItem.clsDrPosKitItem)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.GetDataRow: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try

            GetDataRow = dr

        End Using
    End Function
#End Region

#Region " GetDataTable Functions (Single Data Table Returned) "
    ''' <summary>
    ''' Returns every row of the table in a new typed table. An empty table yields a table with no
    ''' rows rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDbPosKitItem.clsDtPosKitItem
        Using objTrace As New TraceObject

            Try
                Dim dt As clsDbPosKitItem.clsDtPosKitItem

                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                Using scComm As New SqlClient.SqlCommand(strSQL, scConnection)
                    scComm.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)
                        dt = New clsDbPosKitItem.clsDtPosKitItem
                        ' The table is created fresh for each call, so the caller owns the
                        ' returned object and nothing is shared between calls.
                        sdaAdapter.Fill(dt)
                    End Using
                End Using

                GetDataTable = dt

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Returns every row, ordered by the caller's sort text. When strOrderBy is Nothing or empty,
    ''' "(SELECT NULL)" is used, which satisfies ORDER BY syntax without imposing any order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDbPosKitItem.clsDtPosKitItem
        Using objTrace As New TraceObject

            Try
                Dim dt As clsDbPosKitItem.clsDtPosKitItem

                ' strOrderBy is spliced into the SQL text rather than passed as a parameter, so
                ' the match against g_strOrderByListPattern is the only check it gets. Nothing
                ' skips the check. An empty string is still tested and passes only if the pattern
                ' accepts it. A rejected value throws ArgumentException, which the general catch
                ' wraps in an ApplicationException.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ArgumentException("Invalid sort expression.", "strOrderBy")

                ' For example, strOrderBy "[ProductCode] DESC" ends the query with "ORDER BY
                ' [ProductCode] DESC", while Nothing ends it with "ORDER BY (SELECT NULL)".
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scComm As New SqlClient.SqlCommand(strSQL, scConnection)
                    scComm.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)
                        dt = New clsDbPosKitItem.clsDtPosKitItem
                        sdaAdapter.Fill(dt)
                    End Using
                End Using

                GetDataTableSort = dt

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Filtered table fetch. Every parameter becomes an equality test, and the tests are ANDed.
    ''' With no parameters it returns the whole table, like the single-argument overload.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosKitItem.clsDtPosKitItem
        Using objTrace As New TraceObject

            Try
                Dim dt As clsDbPosKitItem.clsDtPosKitItem

                Dim astrWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' A Nothing or DBNull value gives "= @name". Under SQL Server's default
                    ' ANSI_NULLS setting, that comparison is never true for NULL columns, so such
                    ' a filter returns no rows.
                    astrWhere.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                Next

                ' Each added condition narrows the result further. For example, @PosKitID plus
                ' @PosKitItemIsActive returns only the active items of that kit.
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using scComm As New SqlClient.SqlCommand(strSQL, scConnection)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)
                        dt = New clsDbPosKitItem.clsDtPosKitItem
                        sdaAdapter.Fill(dt)
                    End Using
                End Using

                GetDataTable = dt

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of the overload above with the checked sort text. The WHERE
    ''' clause is built first, because ORDER BY must come after it in the SQL.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosKitItem.clsDtPosKitItem
        Using objTrace As New TraceObject

            Try
                Dim dt As clsDbPosKitItem.clsDtPosKitItem

                Dim astrWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    astrWhere.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                Next

                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' The sort text is checked only after the '@' checks on the parameters, so a bad
                ' parameter name is reported before a bad sort expression.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ArgumentException("Invalid sort expression.", "strOrderBy")

                ' With parameter @PosKitID and strOrderBy Nothing, the query ends "WHERE
                ' [PosKitID] = @PosKitID ORDER BY (SELECT NULL)".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scComm As New SqlClient.SqlCommand(strSQL, scConnection)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)
                        dt = New clsDbPosKitItem.clsDtPosKitItem
                        sdaAdapter.Fill(dt)
                    End Using
                End Using

                GetDataTableSort = dt

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Table version of GetDataRowLike: strings use LIKE and other values use =. All matching rows
    ''' are returned, in no guaranteed order, on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosKitItem.clsDtPosKitItem
        Using objTrace As New TraceObject
            Try
                Dim dt As clsDbPosKitItem.clsDtPosKitItem

                Dim astrWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' The choice depends on the runtime type of each value. A numeric code passed
                    ' as an Integer is compared with =, while the same code passed as a String is
                    ' compared with LIKE.
                    If TypeOf (sp.Value) Is String Then
                        astrWhere.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        astrWhere.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

                Using scComm As New SqlClient.SqlCommand(strSQL, scConnection)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)
                        dt = New clsDbPosKitItem.clsDtPosKitItem
                        sdaAdapter.Fill(dt)
                    End Using
                End Using

                GetDataTableLike = dt

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Same filter as GetDataTableLike, with the sort text appended after the WHERE clause and
    ''' checked the same way as in the other Sort methods.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosKitItem.clsDtPosKitItem
        Using objTrace As New TraceObject
            Try
                Dim dt As clsDbPosKitItem.clsDtPosKitItem

                Dim astrWhere As New List(Of String)
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
                For Each sp As SqlClient.SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    If TypeOf (sp.Value) Is String Then
                        astrWhere.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        astrWhere.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next

                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")

                ' The check applies only to strOrderBy. The LIKE values travel as parameters and
                ' are never spliced into the SQL.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ArgumentException("Invalid sort expression.", "strOrderBy")

                ' For example, parameter "@ProductCode" = "AB%" with strOrderBy "[PosKitItemQty]"
                ' ends the query "WHERE [ProductCode] LIKE @ProductCode ORDER BY [PosKitItemQty]".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scComm As New SqlClient.SqlCommand(strSQL, scConnection)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)
                        dt = New clsDbPosKitItem.clsDtPosKitItem
                        sdaAdapter.Fill(dt)
                    End Using
                End Using

                GetDataTableLikeSort = dt

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows whose PosKitItemID equals the given Guid into a typed table rather than a
    ''' single row. An unknown ID yields an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPosKitItemID As System.Guid) As clsDbPosKitItem.clsDtPosKitItem
        Using objTrace As New TraceObject

            Try
                Dim dt As clsDbPosKitItem.clsDtPosKitItem

                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"
                Using scComm As New SqlClient.SqlCommand(strSQL, scConnection)
                    scComm.CommandTimeout = 60
                    ' The Guid is bound as a typed parameter, never concatenated into the SQL
                    ' text.
                    scComm.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)
                        dt = New clsDbPosKitItem.clsDtPosKitItem
                        sdaAdapter.Fill(dt)
                    End Using
                End Using

                GetDataTable = dt

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' ID lookup with caller-chosen ordering. The sort text goes through the same pattern check,
    ''' and Nothing or empty falls back to "(SELECT NULL)".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidPosKitItemID As System.Guid) As clsDbPosKitItem.clsDtPosKitItem
        Using objTrace As New TraceObject

            Try
                Dim dt As clsDbPosKitItem.clsDtPosKitItem

                ' The check runs before the SQL is built, so a rejected sort expression never
                ' reaches the server.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ArgumentException("Invalid sort expression.", "strOrderBy")

                ' For example, strOrderBy "[PosKitItemCreated]" produces "WHERE [PosKitItemID] =
                ' @PosKitItemID ORDER BY [PosKitItemCreated]".
                Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scComm As New SqlClient.SqlCommand(strSQL, scConnection)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scComm)
                        dt = New clsDbPosKitItem.clsDtPosKitItem
                        sdaAdapter.Fill(dt)
                    End Using
                End Using

                GetDataTableSort = dt

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItem.GetDataTable: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region


End Class
