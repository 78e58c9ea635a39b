' Reads the SalesShift table and returns its rows as typed objects: a dataset (clsDsSalesShift), a
' table (clsDtSalesShift) or a single row (clsDrSalesShift). Every method issues a SELECT of the
' same seven columns. The overloads differ in how the WHERE clause is built: none, equality on a
' Long key, or conditions derived from the names of caller-supplied SqlParameters, where the
' "Like" variants use LIKE for string values. Some overloads also append a caller-supplied ORDER
' BY. GetRecordLike opens its own connection from g_strConnectionString; every other method runs
' on the connection the caller passes in. All methods log failures through a TraceObject and
' rethrow them in the same pattern.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesShift
#Region " Public Methods "

#Region " GetRecordLike "
    ''' <summary>
    ''' Gets array of SalesShift records based on passed parameters
    ''' </summary>
    ''' <param name="aspParams">array of parameters</param>
    ''' <returns>typed dataset</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesShift
        ' Builds the same LIKE/equals filter as GetDataTableLike, but creates, opens and closes
        ' its own connection and returns the whole typed dataset instead of a table. The trace
        ' object is disposed whether the method returns or throws.
        Using trcObject As New TraceObject()

            ' Assigned only inside the Try. Both Catch blocks throw, so the Return below is
            ' reached only after Fill has run and the dataset exists.
            Dim dsSalesShift As clsDsSalesShift

            Try
                Dim strSelect As String
                Dim spParameter As SqlParameter
                Dim aList As New List(Of String)

                ' The same seven-column list is repeated in every query in this file. A column
                ' added to the table shows up in results only after it is added to each of these
                ' strings.
                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

                ' populate where clause from aspParams
                For Each spParameter In aspParams
                    ' The parameter name minus its '@' becomes the column name, so each name must
                    ' be "@" followed by a SalesShift column, such as "@fldSalesShiftNote". The
                    ' name is not checked against the column list; an unknown name fails on the
                    ' server as an invalid column. This exception is thrown inside the Try, so the
                    ' general Catch below wraps it, and the caller sees it with this message
                    ' appended.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    ' String values produce LIKE, so the caller supplies any wildcards. For
                    ' example, the value "POS%" under "@fldSalesShiftComputerName" produces
                    ' "[fldSalesShiftComputerName] LIKE @fldSalesShiftComputerName" and matches
                    ' names beginning with POS. Every value that is not a String takes the equals
                    ' branch, including DBNull.Value and Nothing.
                    If TypeOf spParameter.Value Is String Then
                        ' assume use of like statement
                        aList.Add("[" & spParameter.ParameterName.Trim(CChar("@")) & "] LIKE " & spParameter.ParameterName)
                    Else
                        ' assume use of equals statement
                        aList.Add("[" & spParameter.ParameterName.Trim(CChar("@")) & "] = " & spParameter.ParameterName)
                    End If
                Next

                ' An empty parameter array leaves the list empty, adds no WHERE and returns every
                ' row. Two parameters are joined as "WHERE [fldSalesShiftClosed] =
                ' @fldSalesShiftClosed AND [fldSalesShiftNote] LIKE @fldSalesShiftNote".
                If aList.Count > 0 Then
                    strSelect &= " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' This is the only method in the file that owns its connection. It is built from
                ' the shared connection string, opened before the command runs, and closed and
                ' disposed when the query finishes.
                Using scSQL As New SqlConnection(g_strConnectionString)
                    scSQL.Open()
                    Using cmdSelect As New SqlCommand(strSelect, scSQL)
                        ' CommandTimeout is measured in seconds. A query running longer than a
                        ' minute raises a SqlException, which the general Catch wraps like any
                        ' other failure.
                        cmdSelect.CommandTimeout = 60
                        ' AddRange attaches the caller's own parameter objects, so the
                        ' placeholders written into strSelect above resolve to them by name. A
                        ' SqlParameter that already belongs to another command's collection makes
                        ' AddRange throw, so callers need fresh parameter objects for each call.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using daSalesShift As New SqlDataAdapter(cmdSelect)
                            dsSalesShift = New clsDsSalesShift
                            ' Passing the table name "SalesShift" makes Fill load the rows into
                            ' the dataset table of that name, adding such a table if the dataset
                            ' does not already hold one.
                            daSalesShift.Fill(dsSalesShift, "SalesShift")
                        End Using
                    End Using
                    scSQL.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Catching ThreadAbortException first means an abort is traced and rethrown
                ' unchanged. Without this, the general Catch below would turn it into an
                ' ApplicationException. The two Catch blocks must stay in this order.
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                ' Every other failure is traced and then wrapped. This covers connection errors,
                ' SQL errors, timeouts and the missing-'@' check above. The original exception
                ' stays available as InnerException, and its message is appended to the new one.
                Throw New ApplicationException("clsDbSalesShift.GetRecord: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            Return dsSalesShift

        End Using
    End Function
#End Region

#Region " GetDataRowLike Signatures"

    ''' <summary>
    ''' Gets first data row from SalesShift
    ''' </summary>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <returns>typed datarow</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrSalesShift
        ' Reads the whole table on the caller's connection and returns only its first row, or
        ' Nothing when the table is empty. There is no ORDER BY, so the server decides which row
        ' comes first. The connection is neither opened nor closed here. SqlDataAdapter.Fill opens
        ' a closed connection and closes it again afterwards, and leaves an already open one open.
        Using trcObject As New TraceObject()

            ' Starts as Nothing, so an empty result returns Nothing instead of a row.
            Dim drSalesShift As clsDrSalesShift = Nothing

            Try
                Dim strSelect As String
                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60

                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        Using dtSelect As New clsDtSalesShift

                            ' Fill loads every row even though only one is kept, so the cost grows
                            ' with the size of the table.
                            daSelect.Fill(dtSelect)
                            If dtSelect.Rows.Count > 0 Then
                                ' The cast works only if the rows of clsDtSalesShift are
                                ' clsDrSalesShift instances. Otherwise an InvalidCastException is
                                ' raised here and wrapped by the general Catch.
                                drSalesShift = CType(dtSelect.Rows(0), clsDrSalesShift)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' As in GetRecordLike, an abort is traced and rethrown unwrapped.
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                ' Failures inside the Try reach the caller as an ApplicationException, with the
                ' original as InnerException.
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataRow: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            Return drSalesShift

        End Using
    End Function

    ''' <summary>
    ''' Gets data row from SalesShift based on passed parameters
    ''' </summary>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <param name="aspParams">supports multiple parameters</param>
    ''' <returns>typed datarow</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrSalesShift
        ' Filters with "=" for every parameter, whatever its type, and returns the first matching
        ' row, or Nothing when no row matches. With no parameters it behaves like the
        ' single-argument GetDataRow.
        Using trcObject As New TraceObject()

            Dim drSalesShift As clsDrSalesShift = Nothing

            Try
                Dim strSelect As String
                Dim spParameter As SqlParameter
                Dim aList As New List(Of String)

                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

                ' populate where clause from aspParams
                For Each spParameter In aspParams
                    ' The leading '@' is required because the name is split into a column name and
                    ' a placeholder. A bad name fails before any SQL is sent, and the general
                    ' Catch wraps it.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    ' Strings are compared with "=" here, unlike in GetDataRowLike, so a "%" in a
                    ' value is matched literally. Example: "@fldSalesShiftID" with the value 7
                    ' produces "[fldSalesShiftID] = @fldSalesShiftID".
                    aList.Add("[" & spParameter.ParameterName.Trim(CChar("@")) & "] = " & spParameter.ParameterName)
                Next

                ' With no conditions the query reads the whole table, and only its first row is
                ' returned.
                If aList.Count > 0 Then strSelect &= " WHERE " & Join(aList.ToArray, " AND ")

                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' The parameters added here must be the same objects whose names were written
                    ' into the WHERE clause, or the server reports an undeclared variable.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        Using dtSelect As New clsDtSalesShift

                            daSelect.Fill(dtSelect)
                            ' Several rows may match, but only the first one returned by the
                            ' server is kept.
                            If dtSelect.Rows.Count > 0 Then
                                drSalesShift = CType(dtSelect.Rows(0), clsDrSalesShift)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataRow: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            Return drSalesShift

        End Using
    End Function

    ''' <summary>
    ''' Gets data row from SalesShift based on passed parameters, using LIKE for string values
    ''' </summary>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <param name="aspParams">supports multiple parameters</param>
    ''' <returns>typed datarow</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrSalesShift
        ' Matches GetDataRow with parameters except that string values are compared with LIKE. It
        ' returns the first matching row or Nothing.
        Using trcObject As New TraceObject()

            Dim drSalesShift As clsDrSalesShift = Nothing

            Try
                Dim strSelect As String
                Dim spParameter As SqlParameter
                Dim aList As New List(Of String)

                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

                ' populate where clause from aspParams
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    ' A string value such as "%close%" under "@fldSalesShiftNote" matches any note
                    ' containing "close". Without wildcards, LIKE compares the whole value.
                    If TypeOf spParameter.Value Is String Then
                        ' assume use of like statement
                        aList.Add("[" & spParameter.ParameterName.Trim(CChar("@")) & "] LIKE " & spParameter.ParameterName)
                    Else
                        ' assume use of equals statement
                        aList.Add("[" & spParameter.ParameterName.Trim(CChar("@")) & "] = " & spParameter.ParameterName)
                    End If
                Next

                If aList.Count > 0 Then strSelect &= " WHERE " & Join(aList.ToArray, " AND ")

                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' LIKE and "=" conditions both bind to these same parameter objects by name.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        Using dtSelect As New clsDtSalesShift

                            daSelect.Fill(dtSelect)
                            If dtSelect.Rows.Count > 0 Then
                                ' Because there is no ORDER BY, which matching row counts as first
                                ' is decided by the server.
                                drSalesShift = CType(dtSelect.Rows(0), clsDrSalesShift)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataRow: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            Return drSalesShift

        End Using
    End Function

#End Region

#Region " GetDataRow Signature including fields(s) "
    ''' <summary>Gets data row from SalesShift based on passed parameters</summary>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <param name="lngfldSalesShiftID">Holds the primary key value for the specified table</param>
    ''' <returns>typed data row</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldSalesShiftID As Long) As clsDrSalesShift
        ' Looks up rows whose fldSalesShiftID equals the given key and returns the first one, or
        ' Nothing when no row has that key. The WHERE clause is fixed text, so no parameter-name
        ' rules apply.
        Using trcObject As New TraceObject

            Dim drSalesShift As clsDrSalesShift = Nothing

            Try
                Dim strSelect As String
                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID"

                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' AddWithValue takes its SQL type from the Long argument, which maps to
                    ' bigint.
                    cmdSelect.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        Using dtSelect As New clsDtSalesShift

                            daSelect.Fill(dtSelect)
                            ' If several rows shared the key, only the first would be returned.
                            If dtSelect.Rows.Count > 0 Then
                                drSalesShift = CType(dtSelect.Rows(0), clsDrSalesShift)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                ' Any failure, including a lost or unusable connection, reaches the caller wrapped
                ' in an ApplicationException.
                Throw New ApplicationException("clsDbSalesShift.GetDataRow: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            Return drSalesShift

        End Using
    End Function

#End Region

#Region " GetDataTable Signatures SalesShift "
    ''' <summary>
    ''' Gets datatable from SalesShift based on passed connection
    ''' </summary>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <returns>populated and typed datatable</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtSalesShift
        ' Returns every row, unfiltered and in no defined order, as a typed table. The result is
        ' an empty table, not Nothing, when SalesShift has no rows.
        Using trcObject As New TraceObject()

            Dim dtSalesShift As clsDtSalesShift

            Try
                Dim strSelect As String

                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60
                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        ' Created inside the Try, so the table exists only if the command and
                        ' adapter were set up. Every failure path throws instead of returning.
                        dtSalesShift = New clsDtSalesShift()
                        daSelect.Fill(dtSalesShift)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            ' Reached only when Fill succeeded, so the returned table is never Nothing.
            Return dtSalesShift

        End Using
    End Function
    ''' <summary>
    ''' Gets datatable from SalesShift based on passed parameters and orders it
    ''' </summary>
    ''' <param name="strOrderBy">string containg columns to order by</param>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <returns>populated and typed datatable</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtSalesShift
        ' strOrderBy is inserted into the SQL text verbatim. It must be a valid
        ' ORDER BY list such as "[fldSalesShiftOpenDate] DESC". A malformed value
        ' causes a SQL syntax error, which reaches the caller as an ApplicationException.
        Using trcObject As New TraceObject()

            ' Same as GetDataTable(scConnection) except for the ORDER BY clause appended to the
            ' query text.
            Dim dtSalesShift As clsDtSalesShift

            Try
                Dim strSelect As String

                ' When strOrderBy is Nothing or "", "ORDER BY (SELECT NULL)" keeps the statement
                ' valid without forcing any order. For example, "" produces "... FROM [SalesShift]
                ' ORDER BY (SELECT NULL)".
                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60
                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        dtSalesShift = New clsDtSalesShift()
                        daSelect.Fill(dtSalesShift)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                ' Aborts pass through unwrapped, as in the other methods.
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            Return dtSalesShift

        End Using
    End Function

#End Region

#Region " GetDataTable Signatures SalesShift including parameters "
    ''' <summary>
    ''' Gets datatable from SalesShift based on passed parameters
    ''' </summary>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <param name="aspParams">supports multiple parameters</param>
    ''' <returns>populated and typed datatable</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtSalesShift
        ' Filters with "=" for every parameter and returns all matching rows as a typed table,
        ' which is empty when none match. With no parameters it returns the whole table.
        Using trcObject As New TraceObject()

            Dim dtSalesShift As clsDtSalesShift

            Try
                Dim strSelect As String
                Dim spParameter As SqlParameter
                Dim aList As New List(Of String)

                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

                ' populate where clause from aspParams
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    ' Example: "@fldSalesShiftClosed" with the value True produces
                    ' "[fldSalesShiftClosed] = @fldSalesShiftClosed". String values are compared
                    ' with "=", not LIKE.
                    aList.Add("[" & spParameter.ParameterName.Trim(CChar("@")) & "] = " & spParameter.ParameterName)
                Next

                If aList.Count > 0 Then strSelect &= " WHERE " & Join(aList.ToArray, " AND ")

                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' Each parameter object can belong to only one command's collection, so
                    ' callers pass new objects on each call.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        dtSalesShift = New clsDtSalesShift
                        daSelect.Fill(dtSalesShift)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            Return dtSalesShift

        End Using
    End Function

    ''' <summary>
    ''' Gets datatable from SalesShift based on passed parameters and orders it
    ''' </summary>
    ''' <param name="strOrderBy">string containg columns to order by</param>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <param name="aspParams">supports multiple parameters</param>
    ''' <returns>populated and typed datatable</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtSalesShift
        ' Combines the equality filter of GetDataTable with the ORDER BY handling of
        ' GetDataTableSort.
        Using trcObject As New TraceObject()

            Dim dtSalesShift As clsDtSalesShift

            Try
                Dim strSelect As String
                Dim spParameter As SqlParameter
                Dim aList As New List(Of String)

                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

                ' populate where clause from aspParams
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    aList.Add("[" & spParameter.ParameterName.Trim(CChar("@")) & "] = " & spParameter.ParameterName)
                Next

                If aList.Count > 0 Then strSelect &= " WHERE " & Join(aList.ToArray, " AND ")
                ' ORDER BY has to come after the WHERE clause, so it is appended last. Example:
                ' "@fldSalesShiftClosed" = True with strOrderBy "[fldSalesShiftOpenDate] DESC"
                ' produces "... WHERE [fldSalesShiftClosed] = @fldSalesShiftClosed ORDER BY
                ' [fldSalesShiftOpenDate] DESC".
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' Parameters are attached after the SQL text is complete. Only their names
                    ' appear in the text; their values travel separately.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        dtSalesShift = New clsDtSalesShift
                        daSelect.Fill(dtSalesShift)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            Return dtSalesShift

        End Using
    End Function

#End Region

#Region "GetTableLike Signatures SalesShift including parameters "
    ''' <summary>
    ''' Gets datatable from SalesShift based on passed parameters
    ''' </summary>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <param name="aspParams">supports multiple parameters</param>
    ''' <returns>populated and typed datatable</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtSalesShift
        ' Returns all rows matching the conditions, using LIKE for string values and "=" for all
        ' others. The result is empty when none match.
        Using trcObject As New TraceObject()

            Dim dtSalesShift As clsDtSalesShift

            Try
                Dim strSelect As String
                Dim spParameter As SqlParameter
                Dim aList As New List(Of String)

                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

                ' populate where clause from aspParams
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    ' For example, "@fldSalesShiftComputerName" = "TILL%" together with
                    ' "@fldSalesShiftExported" = False produces "[fldSalesShiftComputerName] LIKE
                    ' @fldSalesShiftComputerName AND [fldSalesShiftExported] =
                    ' @fldSalesShiftExported".
                    If TypeOf spParameter.Value Is String Then
                        ' assume use of like statement
                        aList.Add("[" & spParameter.ParameterName.Trim(CChar("@")) & "] LIKE " & spParameter.ParameterName)
                    Else
                        ' assume use of equals statement
                        aList.Add("[" & spParameter.ParameterName.Trim(CChar("@")) & "] = " & spParameter.ParameterName)
                    End If
                Next

                ' An empty parameter array returns the whole table.
                If aList.Count > 0 Then strSelect &= " WHERE " & Join(aList.ToArray, " AND ")

                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        dtSalesShift = New clsDtSalesShift
                        daSelect.Fill(dtSalesShift)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                ' The caller receives an ApplicationException with the original failure as
                ' InnerException.
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            Return dtSalesShift

        End Using
    End Function

    ''' <summary>
    ''' Gets datatable from SalesShift based on passed parameters and orders it
    ''' </summary>
    ''' <param name="strOrderBy">string containg columns to order by</param>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <param name="aspParams">supports multiple parameters</param>
    ''' <returns>populated and typed datatable</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtSalesShift
        ' Uses the LIKE/equals filter of GetDataTableLike and then appends an ORDER BY. An empty
        ' strOrderBy falls back to "(SELECT NULL)".
        Using trcObject As New TraceObject()

            Dim dtSalesShift As clsDtSalesShift

            Try
                Dim strSelect As String
                Dim spParameter As SqlParameter
                Dim aList As New List(Of String)

                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

                ' populate where clause from aspParams
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    ' String values are matched with LIKE and caller-supplied wildcards. Any other
                    ' value type uses "=".
                    If TypeOf spParameter.Value Is String Then
                        ' assume use of like statement
                        aList.Add("[" & spParameter.ParameterName.Trim(CChar("@")) & "] LIKE " & spParameter.ParameterName)
                    Else
                        ' assume use of equals statement
                        aList.Add("[" & spParameter.ParameterName.Trim(CChar("@")) & "] = " & spParameter.ParameterName)
                    End If
                Next

                If aList.Count > 0 Then strSelect &= " WHERE " & Join(aList.ToArray, " AND ")
                ' strOrderBy is appended verbatim even when no filter was added.
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Only the parameter names appear in the SQL text; their values are bound through
                ' the parameter collection below.
                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        dtSalesShift = New clsDtSalesShift
                        daSelect.Fill(dtSalesShift)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            Return dtSalesShift

        End Using
    End Function

#End Region

#Region "GetDataTable Signatures SalesShift including fields(s) "
    ''' <summary>Gets data table from SalesShift based on passed parameters</summary>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <param name="lngfldSalesShiftID">Holds the primary key value for the specified table</param>
    ''' <returns>typed data table</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldSalesShiftID As Long) As clsDtSalesShift
        ' Returns the rows whose fldSalesShiftID equals the key as a typed table. When none match,
        ' the table is empty, whereas the GetDataRow overload returns Nothing in that case.
        Using trcObject As New TraceObject()

            Dim dtSalesShift As clsDtSalesShift

            Try
                Dim strSelect As String
                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID"

                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' The placeholder name here must match "@fldSalesShiftID" in the fixed WHERE
                    ' text above.
                    cmdSelect.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        dtSalesShift = New clsDtSalesShift()
                        daSelect.Fill(dtSalesShift)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            Return dtSalesShift

        End Using
    End Function

    ''' <summary>Gets data table from SalesShift based on passed parameters</summary>
    ''' <param name="strOrderBy">string containg columns to order by</param>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <param name="lngfldSalesShiftID">Holds the primary key value for the specified table</param>
    ''' <returns>typed data table</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldSalesShiftID As Long) As clsDtSalesShift
        ' Same key lookup as GetDataTable with a key, plus an ORDER BY. The order has an effect
        ' only when more than one row shares the key.
        Using trcObject As New TraceObject()

            Dim dtSalesShift As clsDtSalesShift

            Try
                Dim strSelect As String
                ' The ORDER BY follows the fixed WHERE clause. An empty strOrderBy gives "ORDER BY
                ' (SELECT NULL)", which keeps the statement valid.
                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' The Long key is sent as a bigint parameter.
                    cmdSelect.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)

                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        dtSalesShift = New clsDtSalesShift()
                        daSelect.Fill(dtSalesShift)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            Return dtSalesShift

        End Using
    End Function

#End Region

#Region "GetDataSet Signatures "
    ''' <summary>
    ''' Gets dataset from SalesShift
    ''' </summary>
    ''' <param name="scConnection">active SqlConnection</param>
    ''' <returns>populated dataset with table name</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsSalesShift
        ' Returns every row inside a typed dataset instead of a bare table. Unlike GetRecordLike,
        ' it runs on the caller's connection and applies no filter.
        Using trcObject As New TraceObject()

            Dim dsSalesShift As clsDsSalesShift

            Try
                Dim strSelect As String

                strSelect = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

                Using cmdSelect As New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60
                    Using daSelect As New SqlDataAdapter(cmdSelect)
                        dsSalesShift = New clsDsSalesShift
                        ' Loads the rows into the dataset table named SalesShift, adding one if
                        ' the dataset has none, so callers find them under that name.
                        daSelect.Fill(dsSalesShift, "SalesShift")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcObject.Exception(ex)
                Throw

            Catch ex As Exception
                trcObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)

            End Try

            ' Reached only after Fill succeeded. Every failure path throws before this point.
            Return dsSalesShift
        End Using
    End Function
#End Region

#End Region

End Class
