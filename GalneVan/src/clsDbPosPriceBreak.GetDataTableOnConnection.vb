' Reads rows of the PosPriceBreak table over a caller-supplied SqlConnection and returns them as a
' single typed row, a typed table or a typed data set. Each method builds one SELECT of the same
' twelve columns. It may add a WHERE clause, taken either from SqlParameter names or from the
' PriceBreakID value, and an ORDER BY that BuildOrderBy checks against the known column list. It
' then fills through a SqlDataAdapter with a 60-second timeout. Exceptions raised inside each Try
' are logged through TraceObject and rethrown inside an ApplicationException, except
' ThreadAbortException, which is logged and rethrown unchanged.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPriceBreak
#Region "GetDataRowLike"
    ''' <summary>
    ''' Returns the first row matching the parameter filter, or Nothing when none match.
    ''' String-valued parameters become LIKE tests and all others become equality tests. Column
    ''' names are taken from the parameter names, so each parameter must be named "@" plus a column
    ''' of the table.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPriceBreak
        Using objTrace As New TraceObject
            Dim drReturnValue As clsDrPosPriceBreak = Nothing
            Try
                Dim strSQL As String
                Dim sp As SqlParameter
                Dim aWhere As New List(Of String)

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]"

                ' Each parameter adds one predicate. For example, @Name = "Bulk%" and @Active =
                ' True give "[Name] LIKE @Name" and "[Active] = @Active", which are later joined
                ' into "WHERE [Name] LIKE @Name AND [Active] = @Active".
                For Each sp In aspParams
                    ' This check runs before Trim so that a name without "@" is rejected rather
                    ' than read as a column name. It is thrown inside the Try, so callers see it
                    ' wrapped in the outer ApplicationException.
                    If sp.ParameterName.StartsWith("@") = False Then ' Programmer error
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If

                    ' Only a value whose runtime type is String takes the LIKE branch. Nothing and
                    ' DBNull.Value are not Strings, so they fall through to an equality test.
                    If TypeOf sp.Value Is String Then
                        ' No wildcards are added here, so the caller's value is the whole pattern.
                        ' "Bulk" matches only "Bulk", while "Bulk%" matches any value starting
                        ' with it. Trim strips every leading and trailing '@', so "@@Grade" also
                        ' maps to [Grade].
                        aWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
                    Else
                        aWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                    End If
                Next

                ' With an empty ParamArray there is no WHERE clause and every row of the table is
                ' read.
                If aWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    ' A query running past 60 seconds raises a SqlException, which the general
                    ' Catch below wraps.
                    cmdSelect.CommandTimeout = 60

                    ' The caller's own parameter objects are attached to this command, and their
                    ' names must match the placeholders built above.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Using dtReturnValue As New clsDtPosPriceBreak
                            ' Fill may load several rows, but only the first is kept. With no
                            ' ORDER BY, the server decides which matching row comes first.
                            adat.Fill(dtReturnValue)
                            If (dtReturnValue.Rows.Count > 0) Then
                                drReturnValue = CType(dtReturnValue.Rows(0), clsDrPosPriceBreak)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Caught separately so the abort is logged and rethrown as-is instead of being
                ' wrapped like other errors.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The original exception is kept as InnerException, and its message is appended to
                ' the wrapper's message.
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataRow: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            ' Still Nothing here when the query returned no rows.
            Return drReturnValue
        End Using
    End Function
#End Region

#Region "GetDataRow"
    ''' <summary>
    ''' Looks up rows whose PriceBreakID equals the given Guid and returns the first one, or Nothing
    ''' when there is none.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidPriceBreakID As Guid) As clsDrPosPriceBreak
        Using objTrace As New TraceObject
            Dim drReturnValue As clsDrPosPriceBreak = Nothing
            Try
                Dim strSQL As String

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]"

                strSQL &= " WHERE [PriceBreakID] = @PriceBreakID"

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Guid argument. The value is sent
                    ' as a parameter and never spliced into the SQL text.
                    cmdSelect.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Using dtReturnValue As New clsDtPosPriceBreak
                            adat.Fill(dtReturnValue)
                            ' Any rows beyond the first are dropped, so this returns the same row
                            ' shape as GetDataRowLike.
                            If (dtReturnValue.Rows.Count > 0) Then drReturnValue = CType(dtReturnValue.Rows(0), clsDrPosPriceBreak)
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataRow: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try

            Return drReturnValue
        End Using
    End Function
#End Region

#Region "GetDataTable"
#Region "- Without Paramters -"
    ''' <summary>
    ''' Returns every row of the table, unfiltered and in server order, as a new typed table owned
    ''' by the caller.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosPriceBreak
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]"

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Dim dtReturnValue As New clsDtPosPriceBreak

                        adat.Fill(dtReturnValue)

                        Return dtReturnValue
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Like the parameterless GetDataTable, but sorted. strOrderBy must pass BuildOrderBy,
    ''' otherwise no query is sent.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosPriceBreak
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String

                ' BuildOrderBy runs while the SQL string is built. Its ArgumentException for a bad
                ' column or direction is caught below and surfaces wrapped in an
                ' ApplicationException.
                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]" & " ORDER BY " & BuildOrderBy(strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Dim dtReturnValue As New clsDtPosPriceBreak

                        adat.Fill(dtReturnValue)

                        Return dtReturnValue
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "- With Paramters -"
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreak
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim sp As SqlParameter
                Dim aWhere As New List(Of String)

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]"

                For Each sp In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then ' Programmer error
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If

                    ' For example, @CategoryID yields "[CategoryID] = @CategoryID". Two parameters
                    ' for the same column produce two predicates joined by AND.
                    aWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                Next

                ' No parameters means no WHERE clause, and the result holds every row.
                If aWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' Placeholder names in the WHERE text come straight from these parameters, so
                    ' the names and the collection always agree.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Dim dtReturnValue As New clsDtPosPriceBreak

                        adat.Fill(dtReturnValue)

                        Return dtReturnValue
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of GetDataTable with a validated sort.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreak
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim sp As SqlParameter
                Dim aWhere As New List(Of String)

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]"

                For Each sp In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then ' Programmer error
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If

                    aWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                Next

                If aWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
                End If

                ' Appended after the WHERE clause because SQL requires ORDER BY to follow WHERE.
                ' With no parameters it directly follows the FROM clause.
                strSQL &= " ORDER BY " & BuildOrderBy(strOrderBy)


                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Dim dtReturnValue As New clsDtPosPriceBreak

                        adat.Fill(dtReturnValue)

                        Return dtReturnValue
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "- Where Like -"
    ''' <summary>
    ''' Same filter rules as GetDataRowLike (LIKE for String values, equality otherwise), but every
    ''' matching row is returned instead of only the first.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreak
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim sp As SqlParameter
                Dim aWhere As New List(Of String)

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]"

                For Each sp In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then ' Programmer error
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' The choice between LIKE and "=" depends on each parameter's Value at call
                    ' time, not on its declared SqlDbType.
                    If TypeOf sp.Value Is String Then
                        aWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
                    Else
                        aWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                    End If
                Next

                ' All predicates are ANDed, so a row must satisfy every parameter to be returned.
                If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Dim dtReturnValue As New clsDtPosPriceBreak

                        adat.Fill(dtReturnValue)

                        Return dtReturnValue
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreak
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim sp As SqlParameter
                Dim aWhere As New List(Of String)

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]"

                For Each sp In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then ' Programmer error
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    If TypeOf sp.Value Is String Then
                        aWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
                    Else
                        aWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                    End If
                Next

                If aWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
                End If

                ' BuildOrderBy output holds only bracketed names from its fixed column list plus
                ' ASC or DESC.
                strSQL &= " ORDER BY " & BuildOrderBy(strOrderBy)
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Dim dtReturnValue As New clsDtPosPriceBreak
                        adat.Fill(dtReturnValue)
                        Return dtReturnValue
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region
#End Region


#Region "GetDataTable"
#Region "- By PriceBreakID -"
    ''' <summary>
    ''' Same key lookup as GetDataRow, but it returns the whole typed table, which is empty when no
    ''' row has that PriceBreakID.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidPriceBreakID As Guid) As clsDtPosPriceBreak
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]"

                strSQL &= " WHERE [PriceBreakID] = @PriceBreakID"

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    cmdSelect.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Dim dtReturnValue As New clsDtPosPriceBreak

                        adat.Fill(dtReturnValue)

                        Return dtReturnValue
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Key lookup with a validated sort. The ORDER BY is written on the same line as the WHERE
    ''' clause, after it.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPriceBreakID As Guid) As clsDtPosPriceBreak
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]"

                strSQL &= " WHERE [PriceBreakID] = @PriceBreakID ORDER BY " & BuildOrderBy(strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' The name "@PriceBreakID" must match the placeholder in the SQL text built
                    ' above.
                    cmdSelect.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Dim dtReturnValue As New clsDtPosPriceBreak

                        adat.Fill(dtReturnValue)

                        Return dtReturnValue
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region
#End Region

#Region "GetDataSet"
#Region "- Without Paramters -"
    ''' <summary>
    ''' Returns every row inside a new typed data set rather than a bare table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosPriceBreak
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]"

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Dim dsReturnValue As New clsDsPosPriceBreak

                        ' The source table name "PosPriceBreak" tells the adapter which DataTable
                        ' in the set receives the rows. If the set has no table of that name, Fill
                        ' creates one.
                        adat.Fill(dsReturnValue, "PosPriceBreak")

                        Return dsReturnValue
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Unfiltered data set, sorted through BuildOrderBy. An invalid sort throws before the query
    ''' runs.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPosPriceBreak
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]" & " ORDER BY " & BuildOrderBy(strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Dim dsReturnValue As New clsDsPosPriceBreak

                        adat.Fill(dsReturnValue, "PosPriceBreak")

                        Return dsReturnValue
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "- With Paramters -"
    ''' <summary>
    ''' Equality-only filter like the parameterized GetDataTable, with the result placed in a typed
    ''' data set.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPriceBreak
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim sp As SqlParameter
                Dim aWhere As New List(Of String)

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]"

                For Each sp In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then ' Programmer error
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If

                    ' Parameter names double as column names, so "@ShelfSize" filters
                    ' "[ShelfSize]" and a misspelt name fails on the server as an unknown column.
                    aWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                Next

                If aWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Dim dsReturnValue As New clsDsPosPriceBreak

                        adat.Fill(dsReturnValue, "PosPriceBreak")

                        Return dsReturnValue
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Equality filter plus validated sort, returned as a typed data set.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPriceBreak
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim sp As SqlParameter
                Dim aWhere As New List(Of String)

                strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade]," & " [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active]" & " FROM [PosPriceBreak]"

                For Each sp In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then ' Programmer error
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If

                    aWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                Next

                If aWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aWhere.ToArray(), " AND ")
                End If

                ' Sort text is validated and rebuilt here, after the WHERE clause has been
                ' assembled.
                strSQL &= " ORDER BY " & BuildOrderBy(strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60

                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adat As New SqlDataAdapter(cmdSelect)
                        Dim dsReturnValue As New clsDsPosPriceBreak

                        adat.Fill(dsReturnValue, "PosPriceBreak")

                        Return dsReturnValue
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region
#End Region

    ''' <summary>
    ''' Turns a caller's sort text into a safe ORDER BY list. Only the twelve selected columns are
    ''' accepted, each optionally followed by ASC or DESC. For example, " name desc, [Grade]"
    ''' becomes "[Name] DESC, [Grade]". Any other input throws ArgumentException.
    ''' </summary>
    Private Shared Function BuildOrderBy(ByVal strOrderBy As String) As String
        Dim astrColumns() As String = {"PriceBreakID", "Name", "CategoryID", "TypeID", "LocationID", "Grade", "Package", "ShelfSize", "StartDate", "EndDate", "AvailableDays", "Active"}
        Dim aTerms As New List(Of String)

        ' Terms are split on commas. An empty string, or a trailing comma as in "Name,", leaves an
        ' empty term with no tokens, which is rejected below.
        For Each strTerm As String In strOrderBy.Split(","c)
            ' Splitting on spaces, tabs and line breaks with empty entries removed lets terms such
            ' as "  Grade\tDESC " parse into exactly two tokens.
            Dim astrParts() As String = strTerm.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            ' One token is a bare column and two are a column plus a direction. "Name DESC X" has
            ' three tokens and fails.
            If astrParts.Length < 1 OrElse astrParts.Length > 2 Then
                Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
            End If

            Dim strColumn As String = astrParts(0)
            ' Surrounding brackets are stripped only as a pair and only when something lies
            ' between them. "[]" is left alone and "[Name" keeps its bracket, so both fail the
            ' lookup.
            If strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
                strColumn = strColumn.Substring(1, strColumn.Length - 2)
            End If

            ' Matching ignores case, so "grade", "GRADE" and "[Grade]" all resolve to the Grade
            ' entry.
            Dim intIndex As Integer = Array.FindIndex(astrColumns, Function(s As String) String.Equals(s, strColumn, StringComparison.OrdinalIgnoreCase))
            If intIndex < 0 Then
                Throw New ArgumentException("Invalid sort column: " & astrParts(0))
            End If

            ' The emitted name is the list's own spelling re-bracketed, not the caller's text. For
            ' example, "activE" becomes "[Active]", so only known identifiers reach the SQL.
            Dim strResult As String = "[" & astrColumns(intIndex) & "]"
            ' With no direction token, nothing is appended and the server's default ascending
            ' order applies.
            If astrParts.Length = 2 Then
                ' Only ASC and DESC, in any letter case, are accepted. Anything else, such as
                ' "DOWN", throws.
                If String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) Then
                    strResult &= " ASC"
                ElseIf String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
                    strResult &= " DESC"
                Else
                    Throw New ArgumentException("Invalid sort direction: " & astrParts(1))
                End If
            End If

            aTerms.Add(strResult)
        Next

        ' Terms keep the caller's order, which sets sort priority. "Grade, Name DESC" sorts by
        ' Grade first and then by Name descending.
        Return String.Join(", ", aTerms)
    End Function


End Class
