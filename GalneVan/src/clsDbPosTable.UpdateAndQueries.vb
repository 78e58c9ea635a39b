' Reads and updates rows of the SQL Server table PosTable through ADO.NET, returning them as
' clsDtPosTable tables or single clsDrPosTable rows. The two Update overloads run on a connection
' and transaction supplied by the caller. Every query instead opens its own connection from
' g_strConnectionString, fills a fresh table through a SqlDataAdapter, and closes the connection
' before returning. Filtered overloads turn each SqlParameter's name into a column name, so
' "@Name" filters or sets [Name], and the Like variants compare string values with LIKE. Sort
' overloads pass caller-supplied ORDER BY text through ValidateOrderByClause first. Every method
' except ValidateOrderByClause wraps its work in a TraceObject, logs failures to it, and rethrows
' them as ApplicationException, except ThreadAbortException, which is rethrown as is.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Collections.Generic
Imports System.Threading

Partial Public NotInheritable Class clsDbPosTable

    ''' <summary>
    ''' Accepts only a comma-separated list of column names, matched case-insensitively. Each name
    ''' may be bracketed, may be qualified once with a dot, and may be followed by ASC or DESC. For
    ''' example "[Name] DESC, SortOrder" passes, while "Name; X" fails because the semicolon is
    ''' outside the pattern. Nothing, an empty string and whitespace alone all throw, because at
    ''' least one word character is required. The input is returned unchanged, so callers
    ''' concatenate exactly the text that was checked.
    ''' </summary>
    Private Shared Function ValidateOrderByClause(ByVal strOrderBy As String) As String
        Const strPattern As String = "^\s*\[?\w+\]?(\.\[?\w+\]?)?(\s+(ASC|DESC))?(\s*,\s*\[?\w+\]?(\.\[?\w+\]?)?(\s+(ASC|DESC))?)*\s*$"
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, strPattern, RegexOptions.IgnoreCase) Then
            ' Callers invoke this inside their Try, so this exception reaches their caller wrapped
            ' in the ApplicationException built by the general Catch.
            Throw New ApplicationException("Invalid ORDER BY clause.")
        End If
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Writes every non-key column of drRow back to the row whose PosTableID matches, using the
    ''' caller's connection and transaction. The connection must already be open; this method never
    ''' opens, closes or commits it. The affected-row count is not checked, so an ID that matches
    ''' nothing completes without error.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
         ByVal drRow As clsDrPosTable)

        ' The TraceObject spans the whole call and is disposed on every exit, including after a
        ' Catch clause rethrows.
        Using tiTrace As New TraceObject()
            Try

                Const strCommand As String = "UPDATE [PosTable] SET [Location] = @Location, [Name] = @Name, [Capacity] = @Capacity, [Active] = @Active, " + _
                 "[SortOrder] = @SortOrder WHERE [PosTableID] = @PosTableID"

                Using scmCommand As New SqlCommand(strCommand, scConnection, stTransaction)
                    ' Every command in this class uses a 60-second timeout instead of the ADO.NET
                    ' default of 30 seconds.
                    scmCommand.CommandTimeout = 60
                    ' Values are taken from the row as stored, so a DBNull in a column is sent to
                    ' the server as SQL NULL.
                    scmCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosTableID)
                    scmCommand.Parameters.Add("@Location", SqlDbType.NVarChar).Value = drRow(FieldNameLocation)
                    scmCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                    scmCommand.Parameters.Add("@Capacity", SqlDbType.Int).Value = drRow(FieldNameCapacity)
                    scmCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)
                    scmCommand.Parameters.Add("@SortOrder", SqlDbType.Int).Value = drRow(FieldNameSortOrder)
                    scmCommand.ExecuteNonQuery()
                End Using

            Catch ex1 As ThreadAbortException
                ' ThreadAbortException derives from Exception, so it must be caught ahead of the
                ' general clause. Here it is logged and rethrown unchanged instead of being
                ' wrapped; swapping the two Catch clauses would change that.
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                ' The wrapper keeps the original exception as InnerException and copies its
                ' message into the text, so callers see both the method name and the database
                ' error.
                Throw New ApplicationException("clsDbPosTable.Update: Error updating record in table ""PosTable"": " + ex2.Message, ex2)
            End Try
        End Using

    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
        ByVal guidPosTableID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)

        Using tiTrace As New TraceObject()
            ' Collects one "[column] = @param" fragment per parameter, in the order the parameters
            ' were given.
            Dim astrParams As New List(Of String)

            Try
                For Each spParam As SqlParameter In aspParams
                    ' The name must start with '@' because it is used verbatim as the placeholder
                    ' in the SQL text. The check runs before anything is sent, so one bad name
                    ' aborts the whole update.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + _
                              spParam.ParameterName)
                    End If
                    ' TrimStart removes only leading '@' characters, and the rest of the name
                    ' becomes the bracketed column name.
                    astrParams.Add("[" + spParam.ParameterName.TrimStart("@"c) + "] = " + spParam.ParameterName)
                Next

                ' With no parameters the SET list is empty and the server rejects the statement;
                ' the caller receives that as the wrapped ApplicationException below.
                Dim strCommand As String = "UPDATE [PosTable] SET " + String.Join(", ", astrParams.ToArray) + " WHERE [PosTableID] = @PosTableID"

                Using scmCommand As New SqlCommand(strCommand, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' @PosTableID is added here from the Guid argument, so callers do not put it
                    ' in aspParams.
                    scmCommand.Parameters.Add("@PosTableID", SqlDbType.UniqueIdentifier).Value = guidPosTableID
                    ' AddRange attaches the caller's own SqlParameter objects rather than copies,
                    ' and a SqlParameter can belong to only one parameter collection at a time.
                    scmCommand.Parameters.AddRange(aspParams)
                    scmCommand.ExecuteNonQuery()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.Update: Error updating record in table ""PosTable"": " + ex2.Message, ex2)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Reads the whole table on a new connection and returns its first row, or Nothing when the
    ''' table is empty. There is no ORDER BY, so the server decides which row comes first and the
    ''' result follows no column order.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosTable

        Using tiTrace As New TraceObject

            Dim drRow As clsDrPosTable = Nothing

            Try
                Const strSelect As String = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                ' This connection is separate from any connection and transaction passed to
                ' Update.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSelect, scConnection)
                        scmCommand.CommandTimeout = 60
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            Using datTable As New clsDtPosTable
                                ' Fill loads every returned row into the typed table before the
                                ' first one is taken, so the whole table is read even though only
                                ' one row is kept.
                                sdaDataAdapter.Fill(datTable)
                                If datTable.Rows.Count > 0 Then
                                    drRow = datTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    ' Close is explicit on the success path; if Fill throws, the Using blocks
                    ' still close and dispose the connection before the Catch runs.
                    scConnection.Close()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.GetDataRow: Error retrieving data from table ""PosTable"": " + ex2.Message, ex2)
            End Try

            ' Reached only when no exception was raised, because otherwise the Catch clauses have
            ' already thrown.
            Return drRow

        End Using

    End Function

    ''' <summary>
    ''' Returns the first row matching all the given equality filters, or Nothing if none match.
    ''' Each parameter name, without its '@', is the column to compare. With no parameters no WHERE
    ''' clause is added, so this behaves like the parameterless overload.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosTable

        Using tiTrace As New TraceObject

            Dim drRow As clsDrPosTable = Nothing

            Try
                Dim strSelect As String
                Dim astrParams As New List(Of String)

                strSelect = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + _
                              spParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name, so "@Name" yields "[Name] =
                    ' @Name".
                    astrParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next

                If astrParams.Count > 0 Then
                    ' Filters are joined with AND: @Location and @Active give "WHERE [Location] =
                    ' @Location AND [Active] = @Active". A parameter whose value is DBNull.Value
                    ' still produces an = comparison, and under standard SQL NULL handling that
                    ' comparison matches no rows.
                    strSelect += " WHERE " + Join(astrParams.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSelect, scConnection)
                        scmCommand.CommandTimeout = 60
                        ' The same parameter objects that named the columns now supply the values,
                        ' so the WHERE text and the parameter collection list the same names.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            Using datTable As New clsDtPosTable
                                sdaDataAdapter.Fill(datTable)
                                If datTable.Rows.Count > 0 Then
                                    drRow = datTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.GetDataRow: Error retrieving data from table ""PosTable"": " + ex2.Message, ex2)
            End Try

            Return drRow

        End Using

    End Function

    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosTable

        Using tiTrace As New TraceObject()

            Dim drRow As clsDrPosTable = Nothing

            Try
                Dim strSelect As String
                Dim astrParams As New List(Of String)

                strSelect = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + _
                              spParam.ParameterName)
                    End If
                    ' The operator is chosen from the runtime type of Value. A String gives LIKE;
                    ' anything else, including DBNull.Value or a value left as Nothing, gives =.
                    If TypeOf spParam.Value Is String Then
                        astrParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        astrParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next

                If astrParams.Count > 0 Then
                    strSelect += " WHERE " + Join(astrParams.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSelect, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            Using datTable As New clsDtPosTable
                                sdaDataAdapter.Fill(datTable)
                                If datTable.Rows.Count > 0 Then
                                    drRow = datTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.GetDataRow: Error retrieving data from table ""PosTable"": " + ex2.Message, ex2)
            End Try

            Return drRow

        End Using

    End Function

    ''' <summary>
    ''' Fetches the row whose PosTableID equals the given Guid, returning Nothing when no row has
    ''' that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal guidPosTableID As System.Guid) As clsDrPosTable

        Using tiTrace As New TraceObject

            Dim drRow As clsDrPosTable = Nothing

            Try
                Const strSelect As String = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSelect, scConnection)
                        scmCommand.CommandTimeout = 60
                        ' AddWithValue infers the parameter type from the Guid, which gives
                        ' UniqueIdentifier, the same type Update declares explicitly.
                        scmCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            Using datTable As New clsDtPosTable
                                sdaDataAdapter.Fill(datTable)
                                If datTable.Rows.Count > 0 Then
                                    drRow = datTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.GetDataRow: Error retrieving data from table ""PosTable"": " + ex2.Message, ex2)
            End Try

            Return drRow

        End Using

    End Function

    ''' <summary>
    ''' Returns all rows of the table in a new clsDtPosTable. An empty table gives a table with zero
    ''' rows, never Nothing. Unlike the temporary table in GetDataRow, this one is not disposed
    ''' here, so the caller owns it.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosTable

        Using tiTrace As New TraceObject

            ' Assigned only inside the Try; every path that skips the assignment throws, so Return
            ' never sees it unset.
            Dim datTable As clsDtPosTable

            Try
                Const strSelect As String = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSelect, scConnection)
                        scmCommand.CommandTimeout = 60
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            ' Created inside the adapter block but outside any Using, because it
                            ' is the return value.
                            datTable = New clsDtPosTable
                            sdaDataAdapter.Fill(datTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.GetDataTable: Error retrieving data from table ""PosTable"": " + ex2.Message, ex2)
            End Try

            Return datTable

        End Using

    End Function

    ''' <summary>
    ''' Returns all rows ordered by strOrderBy; for example "Location, SortOrder DESC" produces "...
    ''' FROM [PosTable] ORDER BY Location, SortOrder DESC". The clause is validated while the SQL
    ''' text is built, before any connection opens. An invalid clause therefore throws without
    ''' touching the database and arrives wrapped by the general Catch.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosTable

        Using tiTrace As New TraceObject

            Dim datTable As clsDtPosTable

            Try
                Dim strSelect As String = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] ORDER BY " + ValidateOrderByClause(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSelect, scConnection)
                        scmCommand.CommandTimeout = 60
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            datTable = New clsDtPosTable
                            sdaDataAdapter.Fill(datTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.GetDataTable: Error retrieving data from table ""PosTable"": " + ex2.Message, ex2)
            End Try

            Return datTable

        End Using

    End Function

    ''' <summary>
    ''' Returns every row that satisfies all the equality filters, building the WHERE clause the
    ''' same way as the filtered GetDataRow. With no parameters the whole table is returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTable

        Using tiTrace As New TraceObject

            Dim datTable As clsDtPosTable

            Try
                Dim strSelect As String
                Dim astrParams As New List(Of String)

                strSelect = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + _
                              spParam.ParameterName)
                    End If
                    astrParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next

                If astrParams.Count > 0 Then
                    strSelect += " WHERE " + Join(astrParams.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSelect, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            datTable = New clsDtPosTable
                            sdaDataAdapter.Fill(datTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.GetDataTable: Error retrieving data from table ""PosTable"": " + ex2.Message, ex2)
            End Try

            Return datTable

        End Using

    End Function

    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTable

        Using tiTrace As New TraceObject

            Dim datTable As clsDtPosTable

            Try
                Dim strSelect As String
                Dim astrParams As New List(Of String)

                strSelect = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + _
                              spParam.ParameterName)
                    End If
                    astrParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next

                If astrParams.Count > 0 Then
                    strSelect += " WHERE " + Join(astrParams.ToArray, " AND ")
                End If

                ' Validation runs after the parameter names are checked, so when both are wrong
                ' the bad parameter name is reported rather than the bad ORDER BY clause.
                strSelect += " ORDER BY " + ValidateOrderByClause(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSelect, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            datTable = New clsDtPosTable
                            sdaDataAdapter.Fill(datTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.GetDataTable: Error retrieving data from table ""PosTable"": " + ex2.Message, ex2)
            End Try

            Return datTable

        End Using

    End Function

    ''' <summary>
    ''' Returns all rows matching the filters, using LIKE for string values and = for everything
    ''' else, as GetDataRowLike does.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTable

        Using tiTrace As New TraceObject

            Dim datTable As clsDtPosTable

            Try
                Dim strSelect As String
                Dim astrParams As New List(Of String)

                strSelect = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + _
                              spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        astrParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        astrParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next

                If astrParams.Count > 0 Then
                    strSelect += " WHERE " + Join(astrParams.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSelect, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            datTable = New clsDtPosTable
                            sdaDataAdapter.Fill(datTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.GetDataTable: Error retrieving data from table ""PosTable"": " + ex2.Message, ex2)
            End Try

            Return datTable

        End Using

    End Function

    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTable

        Using tiTrace As New TraceObject

            Dim datTable As clsDtPosTable

            Try
                Dim strSelect As String
                Dim astrParams As New List(Of String)

                strSelect = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + _
                              spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        astrParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        astrParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next

                If astrParams.Count > 0 Then
                    strSelect += " WHERE " + Join(astrParams.ToArray, " AND ")
                End If

                strSelect += " ORDER BY " + ValidateOrderByClause(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSelect, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            datTable = New clsDtPosTable
                            sdaDataAdapter.Fill(datTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.GetDataTable: Error retrieving data from table ""PosTable"": " + ex2.Message, ex2)
            End Try

            Return datTable

        End Using

    End Function

    ''' <summary>
    ''' Returns the rows whose PosTableID equals the Guid, in table form rather than as a single
    ''' row. The table is empty rather than Nothing when there is no match.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal guidPosTableID As System.Guid) As clsDtPosTable

        Using tiTrace As New TraceObject

            Dim datTable As clsDtPosTable

            Try
                Const strSelect As String = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSelect, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            datTable = New clsDtPosTable
                            sdaDataAdapter.Fill(datTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.GetDataTable: Error retrieving data from table ""PosTable"": " + ex2.Message, ex2)
            End Try

            Return datTable

        End Using

    End Function

    ''' <summary>
    ''' Performs the same ID lookup with a validated ORDER BY appended after the WHERE clause. Note
    ''' that strOrderBy comes first in the argument list, then the Guid.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidPosTableID As System.Guid) As clsDtPosTable

        Using tiTrace As New TraceObject

            Dim datTable As clsDtPosTable

            Try
                Dim strSelect As String = "SELECT [PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] FROM [PosTable] WHERE [PosTableID] = @PosTableID ORDER BY " + ValidateOrderByClause(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSelect, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)
                        Using sdaDataAdapter As New SqlDataAdapter(scmCommand)
                            datTable = New clsDtPosTable
                            sdaDataAdapter.Fill(datTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As ThreadAbortException
                tiTrace.Exception(ex1)
                Throw
            Catch ex2 As Exception
                tiTrace.Exception(ex2)
                Throw New ApplicationException("clsDbPosTable.GetDataTable: Error retrieving data from table ""PosTable"": " + ex2.Message, ex2)
            End Try

            Return datTable

        End Using

    End Function

End Class
