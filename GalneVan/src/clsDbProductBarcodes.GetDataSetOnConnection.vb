' Reads rows of the ProductBarcodes table into typed datasets, typed tables or single typed rows,
' always selecting the same four columns. Each method builds its SELECT text, attaches parameters,
' runs it through a SqlDataAdapter with a 60-second timeout and returns the filled result. The
' parameter-array methods turn each parameter name, minus its '@', into a column criterion joined
' with AND, and the Like variants test string values with LIKE instead of equals. Methods that
' take a SqlTransaction bind their command to it so they can read inside a transaction the caller
' already has open. Every method traces errors through a TraceObject and rethrows them, wrapping
' all but thread aborts in an ApplicationException.
Option Explicit On
Option Strict Off

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductBarcodes

    '   This is to enable optional sorting on the GetDataSet procedure.
    '     The GetDataSetSort() is the same as GetDataSet() except that it takes an
    '     order by clause.
#Region "Get Dataset"

    '   v Get the entire dataset with the given order by clause.
    '   v Gets all the records with a SELECT * FROM ... WHERE <Equals>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes
        ' The TraceObject is disposed on every exit from the method, including the rethrows in the
        ' Catch blocks below.
        Using oTrace As New TraceObject()
            Try
                Dim astrCriteria As New List(Of String)
                ' The column list is fixed in the text, so the result has these four columns
                ' whatever criteria or sort list are given.
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] " & _
                                       "FROM [ProductBarcodes]"

                ' Each parameter becomes one equality test on the column named by the parameter
                ' name with '@' trimmed off. For example, "@fldProductCode" yields
                ' "[fldProductCode] = @fldProductCode", so parameter names must match column
                ' names.
                For Each spParam As SqlParameter In aspParams
                    ' The same name serves both as the placeholder in the SQL text and, once
                    ' trimmed, as the column name. This check throws before any query runs, and
                    ' the Catch below wraps that exception like a database error.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    astrCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' An empty parameter array adds no WHERE and reads the whole table. Two parameters
                ' give "WHERE [a] = @a AND [b] = @b". The WHERE is appended before the ORDER BY so
                ' the clauses stay in valid SQL order.
                If astrCriteria.Count > 0 Then
                    strCmd &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
                End If
                ' strOrderBy is appended as is after ORDER BY, so it must be a complete sort list
                ' such as "[fldProductCode], [fldProductAltBarcodes] DESC".
                strCmd &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmSelect As New SqlCommand(strCmd, scConnection)
                    ' Allows 60 seconds before the query times out, where a SqlCommand's default
                    ' is 30.
                    scmSelect.CommandTimeout = 60

                    ' The caller's own SqlParameter objects are added, not copies. A SqlParameter
                    ' can sit in only one command's collection at a time, so the same objects
                    ' cannot be added to another command while this one holds them.
                    scmSelect.Parameters.AddRange(aspParams)
                    ' SqlDataAdapter.Fill opens the connection if it is closed and closes it again
                    ' afterwards. An already open connection is left open.
                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        Dim dsTable As New clsDsProductBarcodes
                        ' Rows land in the dataset table named "ProductBarcodes"; Fill creates
                        ' that table if the dataset has none by that name. With no match the
                        ' dataset comes back with zero rows, not Nothing.
                        sdaAdapt.Fill(dsTable, "ProductBarcodes")
                        Return dsTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged so it is not hidden inside an
                ' ApplicationException.
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                ' Every other failure, including the missing '@' exception thrown above, is traced
                ' and rethrown with the original kept as InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '   v Gets all the records with a SELECT * FROM ... WHERE <Like for strings, == for other types>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes
        Using oTrace As New TraceObject()
            Try
                Dim astrCriteria As New List(Of String)
                ' Unlike GetDataSetSort, no ORDER BY is appended, so the order of the returned
                ' rows is left to the server.
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                ' Builds one criterion per parameter, with the same '@' check and column naming as
                ' GetDataSetSort.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The test is on the parameter's Value, not its declared type. A String value
                    ' such as "ABC%" for "@fldProductCode" gives "[fldProductCode] LIKE
                    ' @fldProductCode" and matches codes starting with ABC, so wildcards come from
                    ' the caller. A Long, or a Nothing or DBNull value, is not a String and gets
                    ' an equality test.
                    If TypeOf spParam.Value Is String Then
                        astrCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrCriteria.Count > 0 Then
                    strCmd &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(strCmd, scConnection)
                    scmSelect.CommandTimeout = 60

                    ' As in the other parameter-array methods, the caller's parameter objects
                    ' themselves are attached to this command.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        Dim dsTable As New clsDsProductBarcodes
                        ' Fill maps the result into the "ProductBarcodes" table of the new
                        ' dataset, which is returned even when empty.
                        sdaAdapt.Fill(dsTable, "ProductBarcodes")
                        Return dsTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '   v Gets all the records with a SELECT * FROM ... WHERE <Like for strings, == for other types> with order by clause.
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes
        Using oTrace As New TraceObject()
            Try
                Dim astrCriteria As New List(Of String)
                ' Combines the LIKE-or-equals criteria of GetDataSetLike with the sort handling of
                ' GetDataSetSort.
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' String values are compared with LIKE and all others with equals, exactly as
                    ' in GetDataSetLike.
                    If TypeOf spParam.Value Is String Then
                        astrCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrCriteria.Count > 0 Then
                    strCmd &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
                End If
                ' With no sort list, "(SELECT NULL)" fills the ORDER BY slot, because SQL Server
                ' requires an expression there. It imposes no particular order, so the rows come
                ' back in whatever order the server chooses.
                strCmd &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmSelect As New SqlCommand(strCmd, scConnection)
                    scmSelect.CommandTimeout = 60

                    ' The WHERE text names each parameter, so every parameter in the array must be
                    ' attached here or the query fails with an undeclared variable.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        Dim dsTable As New clsDsProductBarcodes
                        sdaAdapt.Fill(dsTable, "ProductBarcodes")
                        Return dsTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Thread aborts pass through unwrapped; the Catch below wraps all other errors.
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '   v Get an entire dataset by primary key.
    '   v Gets a single record with a SELECT * FROM ... WHERE <Equals> 
    Friend Shared Function GetDataSet( _
                    ByVal scConnection As SqlConnection, _
                    ByVal strfldProductCode As String, _
                    ByVal lngfldProductAltBarcodes As Long) As clsDsProductBarcodes
        Using oTrace As New TraceObject()
            Try
                ' Both values must match. The result is the rows with this product code and this
                ' fldProductAltBarcodes value, which are the only filters applied.
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] " & _
                                       "FROM [ProductBarcodes] " & _
                                       "WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using scmSelect As New SqlCommand(strCmd, scConnection)
                    scmSelect.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the .NET value: a String becomes
                    ' NVarChar and a Long becomes BigInt. A Nothing product code leaves the
                    ' parameter without a value, which SQL Server rejects as not supplied, and
                    ' that surfaces as the wrapped ApplicationException.
                    scmSelect.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                    scmSelect.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        ' A new dataset is filled and returned each call. No key match gives an
                        ' empty "ProductBarcodes" table rather than Nothing.
                        Dim dsTable As New clsDsProductBarcodes
                        sdaAdapt.Fill(dsTable, "ProductBarcodes")
                        Return dsTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '   v Get the entire dataset with the given order by clause.
    '   v Gets a single record with a SELECT * FROM ... WHERE <Equals>
    Friend Shared Function GetDataSetSort( _
                    ByVal strOrderBy As String, _
                    ByVal scConnection As SqlConnection, _
                    ByVal strfldProductCode As String, _
                    ByVal lngfldProductAltBarcodes As Long) As clsDsProductBarcodes
        Using oTrace As New TraceObject()
            Try
                ' The ORDER BY is built into the text here, so it sorts only the rows matching
                ' both key values. An empty or Nothing strOrderBy falls back to "(SELECT NULL)" as
                ' in GetDataSetLikeSort.
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] " & _
                                       "FROM [ProductBarcodes] " & _
                                       "WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes " & _
                                       "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmSelect As New SqlCommand(strCmd, scConnection)
                    scmSelect.CommandTimeout = 60

                    ' The two key parameters are created here, so callers pass plain values, not
                    ' SqlParameter objects.
                    scmSelect.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                    scmSelect.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        Dim dsTable As New clsDsProductBarcodes
                        ' The filled dataset is returned to the caller, who owns it; it is not
                        ' disposed here.
                        sdaAdapt.Fill(dsTable, "ProductBarcodes")
                        Return dsTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataSet: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '   v Get a single record by primary key.
    '   v Retrieves a single record by primary key.
    Friend Shared Function GetRecord( _
                    ByVal scConnection As SqlConnection, _
                    ByVal strfldProductCode As String, _
                    ByVal lngfldProductAltBarcodes As Long) As clsDsProductBarcodes
        Using oTrace As New TraceObject()
            Try
                ' Runs the same two-column query as GetDataSet and likewise returns a whole
                ' dataset rather than a row. Only the method name in the error message differs.
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] " & _
                                       "FROM [ProductBarcodes] " & _
                                       "WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using scmSelect As New SqlCommand(strCmd, scConnection)
                    scmSelect.CommandTimeout = 60

                    ' The Long overload of AddWithValue gives a BigInt parameter; a Nothing
                    ' product code fails at execution as described for GetDataSet.
                    scmSelect.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                    scmSelect.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        Dim dsTable As New clsDsProductBarcodes
                        sdaAdapt.Fill(dsTable, "ProductBarcodes")
                        Return dsTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' The wrapped message names GetRecord, so failures here can be told apart from the
                ' GetDataSet overloads in logs.
                Throw New ApplicationException("clsDbProductBarcodes.GetRecord: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '   v Get the first record of the result of applying the conditions in the given
    '     SqlParameter array.
    '   v Gets a single record with a SELECT * FROM ... WHERE <Equals>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes
        Using oTrace As New TraceObject()
            Try
                Dim astrCriteria As New List(Of String)
                ' The query has no TOP or row limit. The dataset receives every row that meets the
                ' equality criteria, or the whole table when the array is empty.
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Criteria are built the same way as in GetDataSetSort: the trimmed parameter
                    ' name becomes the bracketed column and the full name is the placeholder.
                    astrCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If astrCriteria.Count > 0 Then
                    strCmd &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(strCmd, scConnection)
                    scmSelect.CommandTimeout = 60

                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        Dim dsTable As New clsDsProductBarcodes
                        ' A caller wanting one record reads the first row of the filled
                        ' "ProductBarcodes" table, which may be empty.
                        sdaAdapt.Fill(dsTable, "ProductBarcodes")
                        Return dsTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetRecord: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '   v Gets a single record with a SELECT * FROM ... WHERE <Like for strings, == for other types>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductBarcodes
        Using oTrace As New TraceObject()
            Try
                Dim astrCriteria As New List(Of String)
                ' The query has no row limit, so every matching row is returned even though this
                ' is a record method.
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' String values use LIKE and the caller's wildcards; all other values,
                    ' including Nothing and DBNull, use equals.
                    If TypeOf spParam.Value Is String Then
                        astrCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrCriteria.Count > 0 Then
                    strCmd &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(strCmd, scConnection)
                    scmSelect.CommandTimeout = 60

                    ' The parameters must be attached because the WHERE text refers to each one by
                    ' name.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        Dim dsTable As New clsDsProductBarcodes
                        sdaAdapt.Fill(dsTable, "ProductBarcodes")
                        Return dsTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetRecord: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "Get Datarow"

    '   v Get the first record of the table within a transaction.
    '   v Gets a single row with a SELECT * FROM ...
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrProductBarcodes
        Using oTrace As New TraceObject()
            ' Starts as Nothing and is returned as Nothing when the table has no rows, so callers
            ' must check for it.
            Dim drRecord As clsDrProductBarcodes = Nothing
            Try
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] " & _
                                       "FROM [ProductBarcodes]"
                ' The command is bound to stTransaction because SqlClient refuses to run a command
                ' on a connection with a pending local transaction unless the command carries that
                ' transaction. The connection must therefore be open already.
                Using scmSelect As New SqlCommand(strCmd, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60

                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        ' The typed table is disposed when this block ends; only the reference to
                        ' its first row leaves the method.
                        Using dtTable As New clsDtProductBarcodes
                            sdaAdapt.Fill(dtTable)
                            ' With no ORDER BY, which row is first is up to the server. The cast
                            ' relies on clsDtProductBarcodes creating clsDrProductBarcodes rows;
                            ' otherwise the InvalidCastException is wrapped like any other error.
                            If dtTable.Rows.Count > 0 Then
                                drRecord = CType(dtTable.Rows(0), clsDrProductBarcodes)
                            End If
                        End Using
                    End Using
                End Using
                ' Returns after all the Using blocks have closed, so the command and adapter are
                ' already disposed here.
                Return drRecord
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataRow: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '   v Get the first record of the result of applying the conditions in the given
    '    SqlParameter array within a transaction.
    '   v Gets a single row with a SELECT * FROM ... WHERE <Equals>
    Friend Shared Function GetDataRow( _
               ByVal scConnection As SqlConnection, _
               ByVal stTransaction As SqlTransaction, _
               ByVal ParamArray aspParams() As SqlParameter) As clsDrProductBarcodes
        Using oTrace As New TraceObject()
            Dim drRecord As clsDrProductBarcodes = Nothing
            Try

                Dim astrCriteria As New List(Of String)
                ' The same equality criteria as GetRecord, but run inside the caller's transaction
                ' and reduced to one row.
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, "@fldProductAltSupplier" yields "[fldProductAltSupplier] =
                    ' @fldProductAltSupplier". An empty array reads the whole table, and the first
                    ' row returned is kept.
                    astrCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If astrCriteria.Count > 0 Then
                    strCmd &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
                End If

                ' Binding the command to stTransaction lets this read run inside the caller's open
                ' transaction on the same connection.
                Using scmSelect As New SqlCommand(strCmd, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60

                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        Using dtTable As New clsDtProductBarcodes
                            sdaAdapt.Fill(dtTable)
                            ' When several rows match, only the first one returned is kept; with
                            ' none, drRecord stays Nothing.
                            If dtTable.Rows.Count > 0 Then
                                drRecord = CType(dtTable.Rows(0), clsDrProductBarcodes)
                            End If
                        End Using
                    End Using
                End Using
                Return drRecord
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataRow: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '   v Get the first record of the result of applying the conditions in the given
    '     SqlParameter array within a transaction.
    '   v Gets a single row with a SELECT * FROM ... WHERE <Like (for strings) or Equals> AND <Like (for strings) or Equals> ...
    Friend Shared Function GetDataRowLike( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDrProductBarcodes
        Using oTrace As New TraceObject()
            Dim drRecord As clsDrProductBarcodes = Nothing
            Try

                Dim astrCriteria As New List(Of String)
                ' Works like GetDataRow with parameters, except that String values are matched
                ' with LIKE.
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] FROM [ProductBarcodes]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' A value such as "12%" selects rows whose column starts with 12. Non-string
                    ' values keep exact equality.
                    If TypeOf spParam.Value Is String Then
                        astrCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrCriteria.Count > 0 Then
                    strCmd &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
                End If

                Using scmSelect As New SqlCommand(strCmd, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60

                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        Using dtTable As New clsDtProductBarcodes
                            sdaAdapt.Fill(dtTable)
                            ' Only the first row returned is kept. Without an ORDER BY, which of
                            ' several LIKE matches that is is not fixed.
                            If dtTable.Rows.Count > 0 Then
                                drRecord = CType(dtTable.Rows(0), clsDrProductBarcodes)
                            End If
                        End Using
                    End Using
                End Using
                Return drRecord
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' The wrapped message names GetDataRow, the same as the equality overloads.
                Throw New ApplicationException("clsDbProductBarcodes.GetDataRow: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '   v Get a single record by primary key within a transaction.
    '   v Gets a single record with a SELECT * FROM ... WHERE <Equals> 
    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal strfldProductCode As String, _
            ByVal lngfldProductAltBarcodes As Long) As clsDrProductBarcodes
        Using oTrace As New TraceObject()
            Dim drRecord As clsDrProductBarcodes = Nothing
            Try
                ' The key variant of GetDataRow: both column values must match, and the typed
                ' parameters are built here from plain values.
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] " & _
                                       "FROM [ProductBarcodes] " & _
                                       "WHERE [fldProductCode] = @fldProductCode AND [fldProductAltBarcodes] = @fldProductAltBarcodes"
                Using scmSelect As New SqlCommand(strCmd, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60

                    ' AddWithValue gives NVarChar for the code and BigInt for
                    ' fldProductAltBarcodes, as in GetDataSet.
                    scmSelect.Parameters.AddWithValue("@fldProductCode", strfldProductCode)
                    scmSelect.Parameters.AddWithValue("@fldProductAltBarcodes", lngfldProductAltBarcodes)
                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        Using dtTable As New clsDtProductBarcodes
                            sdaAdapt.Fill(dtTable)
                            ' If several rows match both values, only the first is returned; if
                            ' none match, the result is Nothing.
                            If dtTable.Rows.Count > 0 Then
                                drRecord = CType(dtTable.Rows(0), clsDrProductBarcodes)
                            End If
                        End Using
                    End Using
                End Using
                Return drRecord
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductBarcodes.GetDataRow: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "Get Datatable"

    '   v Get a dataTable in a transacion
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtProductBarcodes
        Using oTrace As New TraceObject()
            Try
                Dim strCmd As String = "SELECT [fldProductCode], [fldProductAltBarcodes], [fldProductAltSupplier], [fldProductAltSupplierCode] " & _
                                       "FROM [ProductBarcodes]"
                ' Reads the whole table within the caller's transaction, with no filter and no
                ' sort.
                Using scmSelect As New SqlCommand(strCmd, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60

                    Using sdaAdapt As New SqlDataAdapter(scmSelect)
                        ' Declared without Using because the filled table is handed to the caller,
                        ' who then owns it and must dispose it.
                        Dim dtTable As New clsDtProductBarcodes
                        ' Fills the typed table directly instead of going through a dataset, so no
                        ' table name mapping is involved. An empty table yields a table with zero
                        ' rows.
                        sdaAdapt.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' As in every method, the original exception is traced first and kept as the
                ' InnerException of the wrapper.
                Throw New ApplicationException("clsDbProductBarcodes.GetDataTable: Error retrieving data from table ""ProductBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class
