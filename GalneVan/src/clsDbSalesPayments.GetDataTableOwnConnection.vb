' Reads the SalesPayments table into typed rows, tables and datasets. Each query method runs one
' SELECT of the same three columns on its own connection, opened from g_strConnectionString and
' disposed before it returns. Filters come either as a caller-built SqlParameter list, whose names
' become the WHERE columns, or as the fldSaleID and fldPaymentID pair. The Like variants switch
' string-valued filters to LIKE. Sorted variants pass the caller's sort text through BuildOrderBy,
' which checks it against a fixed column list before appending it. Every query method times itself
' with a TraceObject and reports failures to it; a thread abort passes through unchanged, and
' every other failure is rethrown wrapped in an ApplicationException that names the table.
Option Explicit On

Imports System.Data.SqlClient
Imports GalneVan.modGlobals
Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbSalesPayments
    Friend Shared Function GetDataRow(ParamArray aspParams As SqlParameter()) As clsDrSalesPayments
        ' objTiming is disposed at End Using whether the method returns or throws, so the timing
        ' scope closes on every path.
        Using objTiming As New TraceObject
            Dim objReturn As clsDrSalesPayments = Nothing

            Try
                Dim strSelect As String
                Dim objParameter As SqlParameter
                Dim lstWheres As New List(Of String)

                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments]"

                For Each objParameter In aspParams
                    ' Without this check, a name such as "fldSaleID" would build "[fldSaleID] =
                    ' fldSaleID". That compares the column with itself and matches every non-null
                    ' row instead of filtering.
                    If objParameter.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParameter.ParameterName)
                    End If

                    ' Trim strips '@' from both ends, so "@fldSaleID@" also maps to [fldSaleID].
                    ' The name goes into the SQL text as it stands, so it must be a real column of
                    ' SalesPayments or the server rejects the query.
                    lstWheres.Add("[" & objParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParameter.ParameterName)
                Next

                ' Skipped when no parameters are given, so the query reads the whole table rather
                ' than ending in a bare WHERE.
                If lstWheres.Count > 0 Then
                    ' Join puts AND between the terms. Two parameters give "WHERE [fldSaleID] =
                    ' @fldSaleID AND [fldPaymentID] = @fldPaymentID".
                    strSelect &= " WHERE " & Join(lstWheres.ToArray, " AND ")
                End If

                ' Each call opens and disposes its own connection and shares nothing with other
                ' calls, so these methods need no particular call order.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        ' A query running past 60 seconds raises a SqlException, which the catch
                        ' below wraps like any other failure.
                        cm.CommandTimeout = 60
                        ' The caller's own SqlParameter objects join this command's collection.
                        ' Their names match the placeholders built above by construction, because
                        ' each placeholder is the parameter's own name.
                        cm.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cm)
                            Using tbl As New clsDtSalesPayments
                                da.Fill(tbl)
                                If tbl.Rows.Count > 0 Then
                                    ' No ORDER BY is sent, so when several rows match, the server
                                    ' decides which one comes first; the rest are dropped.
                                    objReturn = tbl.Rows(0)
                                End If

                            End Using
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                ' Wraps every other failure, including the missing-'@' check above. The original
                ' exception is kept as InnerException, and its message is appended to the new one.
                Throw New ApplicationException("clsDbSalesPayments.GetDataRow: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    Friend Shared Function GetDataRowLike(ParamArray aspParams As SqlParameter()) As clsDrSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDrSalesPayments = Nothing

            Try
                Dim strSelect As String
                Dim objParameter As SqlParameter
                Dim lstWheres As New List(Of String)

                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments]"

                For Each objParameter In aspParams
                    If objParameter.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParameter.ParameterName)
                    End If

                    ' The test looks at the .NET type of Value, not at the parameter's SqlDbType,
                    ' so a number held in a string still gets LIKE.
                    If TypeOf objParameter.Value Is String Then
                        lstWheres.Add("[" & objParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParameter.ParameterName)
                    Else
                        lstWheres.Add("[" & objParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParameter.ParameterName)
                    End If
                Next

                If lstWheres.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWheres.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cm)
                            Using tbl As New clsDtSalesPayments
                                da.Fill(tbl)
                                If tbl.Rows.Count > 0 Then
                                    objReturn = tbl.Rows(0)
                                End If

                            End Using
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataRow: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    ''' <summary>
    ''' Looks up one payment by its fldSaleID and fldPaymentID pair and returns Nothing when that
    ''' pair is absent. If more than one row has the pair, whichever row the server returns first is
    ''' used.
    ''' </summary>
    Friend Shared Function GetDataRow(lngfldSaleID As Long, lngfldPaymentID As Long) As clsDrSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDrSalesPayments = Nothing

            Try
                Dim strSelect As String

                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments] " &
                           "WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60

                        ' AddWithValue with a Long infers a BigInt parameter. The placeholder
                        ' names match the ones fixed in the SELECT text above.
                        cm.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        cm.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                        Using da As New SqlDataAdapter(cm)
                            Using tbl As New clsDtSalesPayments
                                da.Fill(tbl)
                                If tbl.Rows.Count > 0 Then
                                    objReturn = tbl.Rows(0)
                                End If

                            End Using
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataRow: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of SalesPayments, unfiltered and in no set order, as a new typed table
    ''' owned by the caller. An empty source table yields an empty clsDtSalesPayments, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDtSalesPayments

            Try
                Dim strSelect As String

                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments]"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60


                        Using da As New SqlDataAdapter(cm)
                            ' objReturn is only assigned here inside the Try; on any failure the
                            ' method throws, so it never returns an unassigned value.
                            objReturn = New clsDtSalesPayments
                            da.Fill(objReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows ordered by strOrderBy, a comma-separated list of known columns, each
    ''' optionally followed by ASC or DESC. An empty or Nothing strOrderBy fails inside BuildOrderBy
    ''' or its Split, and the caller receives that failure as an ApplicationException.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDtSalesPayments
            Try
                Dim strSelect As String

                ' BuildOrderBy runs inside the Try, before any connection opens, so a rejected
                ' sort term is wrapped and reported like a database error without reaching the
                ' server.
                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments] " &
                           "ORDER BY " & BuildOrderBy(strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60

                        Using da As New SqlDataAdapter(cm)
                            objReturn = New clsDtSalesPayments
                            da.Fill(objReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns every row whose columns equal the given parameters, with the same '@' check and
    ''' name-to-column mapping as the parameter form of GetDataRow. With no parameters, the whole
    ''' table is returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ParamArray aspParams As SqlParameter()) As clsDtSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDtSalesPayments
            Try
                Dim strSelect As String
                Dim objParameter As SqlParameter
                Dim lstWheres As New List(Of String)

                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments]"

                For Each objParameter In aspParams
                    If objParameter.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParameter.ParameterName)
                    End If

                    lstWheres.Add("[" & objParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParameter.ParameterName)
                Next

                If lstWheres.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWheres.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cm)
                            objReturn = New clsDtSalesPayments
                            da.Fill(objReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of the parameter form of GetDataTable with BuildOrderBy
    ''' sorting. The sort is appended after any WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams As SqlParameter()) As clsDtSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDtSalesPayments
            Try
                Dim strSelect As String
                Dim objParameter As SqlParameter
                Dim lstWheres As New List(Of String)

                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments]"

                For Each objParameter In aspParams
                    If objParameter.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParameter.ParameterName)
                    End If

                    lstWheres.Add("[" & objParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParameter.ParameterName)
                Next

                If lstWheres.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWheres.ToArray, " AND ")
                End If

                ' Appended last because SQL requires ORDER BY after WHERE; with no parameters it
                ' follows FROM directly.
                strSelect &= " ORDER BY " & BuildOrderBy(strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cm)
                            objReturn = New clsDtSalesPayments
                            da.Fill(objReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    ''' <summary>
    ''' Table form of GetDataRowLike: string-valued parameters use LIKE, others use =, all joined
    ''' with AND, and every matching row is returned.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ParamArray aspParams As SqlParameter()) As clsDtSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDtSalesPayments
            Try
                Dim strSelect As String
                Dim objParameter As SqlParameter
                Dim lstWheres As New List(Of String)

                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments]"

                For Each objParameter In aspParams
                    If objParameter.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParameter.ParameterName)
                    End If

                    ' The pattern travels as a parameter value, so any wildcards come from the
                    ' value alone, never from SQL text built here.
                    If TypeOf objParameter.Value Is String Then
                        lstWheres.Add("[" & objParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParameter.ParameterName)
                    Else
                        lstWheres.Add("[" & objParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParameter.ParameterName)
                    End If
                Next

                If lstWheres.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWheres.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cm)
                            objReturn = New clsDtSalesPayments
                            da.Fill(objReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams As SqlParameter()) As clsDtSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDtSalesPayments
            Try
                Dim strSelect As String
                Dim objParameter As SqlParameter
                Dim lstWheres As New List(Of String)

                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments]"

                For Each objParameter In aspParams
                    If objParameter.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParameter.ParameterName)
                    End If

                    If TypeOf objParameter.Value Is String Then
                        lstWheres.Add("[" & objParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParameter.ParameterName)
                    Else
                        lstWheres.Add("[" & objParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParameter.ParameterName)
                    End If
                Next

                If lstWheres.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWheres.ToArray, " AND ")
                End If

                strSelect &= " ORDER BY " & BuildOrderBy(strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cm)
                            objReturn = New clsDtSalesPayments
                            da.Fill(objReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows for one fldSaleID and fldPaymentID pair as a table. The table is empty, not
    ''' Nothing, when the pair is absent.
    ''' </summary>
    Friend Shared Function GetDataTable(lngfldSaleID As Long, lngfldPaymentID As Long) As clsDtSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDtSalesPayments

            Try
                Dim strSelect As String

                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments] " &
                           "WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60

                        cm.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        cm.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                        Using da As New SqlDataAdapter(cm)
                            objReturn = New clsDtSalesPayments
                            da.Fill(objReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    ''' <summary>
    ''' Key-pair lookup with sorting; the ORDER BY only changes the result when the pair matches
    ''' more than one row.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, lngfldSaleID As Long, lngfldPaymentID As Long) As clsDtSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDtSalesPayments

            Try
                Dim strSelect As String

                ' The sort text is checked by BuildOrderBy while the SELECT string is built,
                ' before the key values are bound, so a bad sort fails without touching the
                ' database.
                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments] " &
                           "WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID " &
                           "ORDER BY " & BuildOrderBy(strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60

                        cm.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        cm.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                        Using da As New SqlDataAdapter(cm)
                            objReturn = New clsDtSalesPayments
                            da.Fill(objReturn)
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows inside a new clsDsSalesPayments rather than as a bare table, in no set
    ''' order.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDsSalesPayments
            Try
                Dim strSelect As String

                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments]"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60

                        Using da As New SqlDataAdapter(cm)
                            objReturn = New clsDsSalesPayments
                            ' The source table name "SalesPayments" makes Fill put the rows into
                            ' the dataset's table of that name, instead of a new table with a
                            ' default name.
                            da.Fill(objReturn, "SalesPayments")
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    ''' <summary>
    ''' Sorted form of GetDataSet. The sort rules are those of BuildOrderBy, and a rejected sort is
    ''' wrapped like any other failure.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDsSalesPayments
            Try
                Dim strSelect As String

                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments] " &
                           "ORDER BY " & BuildOrderBy(strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60

                        Using da As New SqlDataAdapter(cm)
                            objReturn = New clsDsSalesPayments
                            da.Fill(objReturn, "SalesPayments")
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    ''' <summary>
    ''' Parameter-filtered form of GetDataSet, with the same '@' check, name-to-column mapping and
    ''' AND joining as the parameter form of GetDataTable.
    ''' </summary>
    Friend Shared Function GetDataSet(ParamArray aspParams As SqlParameter()) As clsDsSalesPayments
        Using objTiming As New TraceObject
            Dim objReturn As clsDsSalesPayments
            Try
                Dim strSelect As String
                Dim objParameter As SqlParameter
                Dim lstWheres As New List(Of String)

                strSelect = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " &
                           "FROM [SalesPayments]"

                For Each objParameter In aspParams
                    If objParameter.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParameter.ParameterName)
                    End If

                    lstWheres.Add("[" & objParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParameter.ParameterName)
                Next

                If lstWheres.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWheres.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)

                        Using da As New SqlDataAdapter(cm)
                            objReturn = New clsDsSalesPayments
                            da.Fill(objReturn, "SalesPayments")
                        End Using
                    End Using

                    cn.Close()
                End Using
            Catch thrMe As Threading.ThreadAbortException
                objTiming.Exception(thrMe)
                Throw
            Catch ex As Exception
                objTiming.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try

            Return objReturn
        End Using
    End Function

    ''' <summary>
    ''' Allowed sort columns for BuildOrderBy. Sort terms are matched against these names ignoring
    ''' case and emitted with this spelling, so only these three columns can reach an ORDER BY.
    ''' </summary>
    Private Shared ReadOnly s_astrSortColumns As String() = {"fldSaleID", "fldPaymentID", "fldPaymentAmount"}

    ''' <summary>
    ''' Turns caller sort text into a checked ORDER BY list. Each comma-separated term must be one
    ''' column, optionally table-qualified or bracketed, plus an optional ASC or DESC; anything else
    ''' throws ArgumentException. For example, "salespayments.fldpaymentamount desc, [fldSaleID]"
    ''' becomes "[fldPaymentAmount] DESC, [fldSaleID]".
    ''' </summary>
    Private Shared Function BuildOrderBy(strOrderBy As String) As String
        Dim lstTerms As New List(Of String)

        ' Splitting on commas first means an empty input, or a trailing or doubled comma, leaves
        ' an empty term that fails the part count below.
        For Each strTerm As String In strOrderBy.Split(","c)
            ' Any run of spaces, tabs or line breaks separates column from direction, so
            ' "fldSaleID   DESC" gives two parts. Three parts, such as "fldSaleID DESC x", are
            ' rejected.
            Dim astrParts As String() = strTerm.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            If astrParts.Length < 1 OrElse astrParts.Length > 2 Then
                Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
            End If

            Dim strColumn As String = astrParts(0)
            ' Both prefixes are tried in turn, ignoring case; a column written without a table
            ' prefix passes through unchanged.
            For Each strPrefix As String In New String() {"[SalesPayments].", "SalesPayments."}
                If strColumn.StartsWith(strPrefix, StringComparison.OrdinalIgnoreCase) Then
                    strColumn = strColumn.Substring(strPrefix.Length)
                End If
            Next
            ' Requiring a length above 2 leaves "[]" as it is, so it fails the lookup below
            ' instead of becoming an empty name.
            If strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
                strColumn = strColumn.Substring(1, strColumn.Length - 2)
            End If

            Dim strName As String = strColumn
            ' Array.Find returns Nothing when no listed name matches, which aborts the whole sort.
            ' On a match it returns the list's own spelling, so "FLDSALEID" becomes "fldSaleID".
            Dim strMatch As String = Array.Find(s_astrSortColumns, Function(s) String.Equals(s, strName, StringComparison.OrdinalIgnoreCase))
            If strMatch Is Nothing Then
                Throw New ArgumentException("Invalid sort column: " & strOrderBy)
            End If

            ' The bracketed name comes from the list, not from the caller's text, so the quoting
            ' and case in the output are fixed.
            Dim strItem As String = "[" & strMatch & "]"
            If astrParts.Length = 2 Then
                ' Upper-casing lets "desc" or "Desc" pass and sends the normalised keyword to the
                ' server.
                Dim strDirection As String = astrParts(1).ToUpperInvariant()
                If strDirection <> "ASC" AndAlso strDirection <> "DESC" Then
                    Throw New ArgumentException("Invalid sort direction: " & strOrderBy)
                End If
                strItem &= " " & strDirection
            End If

            lstTerms.Add(strItem)
        Next

        ' Terms keep the caller's order, so the first term stays the primary sort key.
        Return Join(lstTerms.ToArray, ", ")
    End Function

End Class
