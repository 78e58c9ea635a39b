' Reads rows of the Operator table over a connection and transaction the caller supplies, and
' returns them as one typed row, a typed table or a typed dataset. Every reader selects the same
' eleven columns. The readers differ only in their WHERE part (none, one operator code, or clauses
' built from SqlParameter names) and in an optional ORDER BY text, which must first pass
' CheckOrderByClause. Each method runs inside a TraceObject; it logs a ThreadAbortException and
' rethrows it, and it logs any other failure and wraps it in an ApplicationException. Open, Commit
' and Dispose are never called on the connection or transaction, so their lifetime stays with the
' caller.
#Region "Imports"

Option Strict Off
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Threading

Imports Valtatia.Logging

#End Region

Partial Public NotInheritable Class clsDbOperator

#Region "    Common"

    ''' <summary>
    ''' Guards the free-text ORDER BY that the Sort readers paste into their SQL. It either throws
    ''' or hands back the very same string, so callers can use it inline while building the
    ''' statement.
    ''' </summary>
    Private Shared Function CheckOrderByClause(ByVal strOrderBy As String) As String

        ' One sort item is a dotted chain of identifiers, each written either in square brackets
        ' without nested brackets or as plain word characters, with an optional ASC or DESC. For
        ' example, "[Operator].[fldOperatorName] desc" is one item.
        Const strItem As String = "(\[[^\[\]]+\]|\w+)(\.(\[[^\[\]]+\]|\w+))*(\s+(ASC|DESC))?"

        ' The pattern is anchored at both ends and needs at least one item, with items separated
        ' by commas. So "fldOperatorName DESC, fldOperatorCode" passes, while Nothing, an empty or
        ' blank string, or text with characters such as ";" or "(" is rejected. Because this runs
        ' inside the callers' Try blocks, the ArgumentException reaches their callers wrapped in
        ' an ApplicationException.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*" & strItem & "(\s*,\s*" & strItem & ")*\s*$", RegexOptions.IgnoreCase) Then
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
        End If

        ' Returns the text unchanged and untrimmed; only the check above applies.
        Return strOrderBy

    End Function  'CheckOrderByClause

#End Region

#Region "    Data"

    ''' <summary>
    ''' Returns the first Operator row matching every given parameter, or Nothing when no row
    ''' matches. A parameter whose value is a String is compared with LIKE, so the caller supplies
    ''' any % or _ wildcards in the value; every other value is compared with "=".
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDrOperator

        ' The trace object spans the whole call. Because it sits in a Using block, it is disposed
        ' on every exit: normal return, rethrow or wrapped throw.
        Using ptm As New TraceObject

            Dim rdrResult As clsDrOperator = Nothing

            Try

                Dim lstrClauses As New List(Of String)

                ' The column list is repeated verbatim in every reader in this class, so adding or
                ' renaming a column means editing each copy.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                ' The column name is the parameter name with its '@' removed. For example,
                ' @fldOperatorName holding "Sm%" yields "[fldOperatorName] LIKE @fldOperatorName",
                ' and @fldOperatorActive holding True yields "[fldOperatorActive] =
                ' @fldOperatorActive". A name without a leading '@' stops the build before any SQL
                ' runs.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf (spParam.Value) Is String Then
                        lstrClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' A value of Nothing is not a String, so it also takes the "=" branch.
                        lstrClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' With no parameters (an empty ParamArray) no WHERE is added, so the query spans
                ' the whole table and this method returns its first row.
                If lstrClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrClauses.ToArray(), " AND ")
                End If

                ' The caller's transaction must be attached to the command. SqlClient refuses to
                ' run a command on a connection that has a pending local transaction unless the
                ' command carries that transaction.
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Each command in this class allows up to 60 seconds before SqlClient times it
                    ' out.
                    scmCommand.CommandTimeout = 60

                    ' The caller's own SqlParameter objects are placed in the command's
                    ' collection; their names must match the placeholders written into the WHERE
                    ' text above.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        Using dtOperator As New clsDtOperator

                            ' Fill opens the connection itself if it is closed and closes it again
                            ' afterwards. When a transaction is passed, the connection must
                            ' already be open.
                            sdaDataAdapter.Fill(dtOperator)

                            ' Only the first row is kept, and it is converted to clsDrOperator by
                            ' late binding, which Option Strict Off permits. With no ORDER BY
                            ' here, which row counts as first among several matches is left to the
                            ' server.
                            If dtOperator.Rows.Count > 0 Then
                                rdrResult = dtOperator.Rows(0)
                            End If

                        End Using  'dtOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ' This exception is logged and rethrown as is, so the general handler below never
                ' wraps it.
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ' Every other failure is logged and rethrown as an ApplicationException, with the
                ' original kept as InnerException and its message appended. This includes the
                ' bad-name ApplicationException thrown above.
                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataRow: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

            ' Still Nothing when the fill produced no rows.
            Return rdrResult

        End Using

    End Function  'GetDataRowLike

    ''' <summary>
    ''' Fetches the single row whose fldOperatorCode equals the given Short, or Nothing when no row
    ''' matches.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Short) As clsDrOperator

        Using ptm As New TraceObject

            Dim rdrResult As clsDrOperator = Nothing

            Try

                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    ' AddWithValue infers the parameter's SQL type from the boxed Short value.
                    scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        Using dtOperator As New clsDtOperator

                            sdaDataAdapter.Fill(dtOperator)

                            If dtOperator.Rows.Count > 0 Then
                                ' The row comes from the table that its Using block disposes right
                                ' after this, and the row is handed back after that block ends.
                                rdrResult = dtOperator.Rows(0)
                            End If

                        End Using  'dtOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataRow: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

            Return rdrResult

        End Using

    End Function  'GetDataRow

    ''' <summary>
    ''' Returns the whole Operator table in a new clsDtOperator; the result is an empty table when
    ''' the table has no rows.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtOperator

        Using ptm As New TraceObject

            Try

                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        ' Unlike the table in the row readers, this table is not in a Using block,
                        ' because it is the result and the caller owns it.
                        Dim dtOperator As New clsDtOperator

                        sdaDataAdapter.Fill(dtOperator)

                        ' Returning from inside the nested Using blocks still disposes the
                        ' adapter, the command and the trace object before control leaves the
                        ' method.
                        Return dtOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

        End Using

    End Function  'GetDataTable

    ''' <summary>
    ''' Whole table, sorted by the checked ORDER BY text.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtOperator

        Using ptm As New TraceObject


            Try

                ' The clause is checked while the SQL string is built, before any command exists,
                ' so a rejected clause costs no database round trip.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] ORDER BY " & CheckOrderByClause(strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        Dim dtOperator As New clsDtOperator

                        sdaDataAdapter.Fill(dtOperator)

                        Return dtOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

        End Using

    End Function  'GetDataTableSort

    ''' <summary>
    ''' Filters with one equality test per parameter, joined by AND. Unlike the Like readers, it
    ''' uses "=" even for string values, so wildcard characters in a value are matched literally.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtOperator

        Using ptm As New TraceObject

            Try

                Dim spParam As SqlParameter
                Dim lstrClauses As New List(Of String)

                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim strips '@' from both ends of the name, so only the leading marker
                        ' is expected; "@fldOperatorCode" becomes "[fldOperatorCode]".
                        lstrClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstrClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrClauses.ToArray(), " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        Dim dtOperator As New clsDtOperator

                        sdaDataAdapter.Fill(dtOperator)

                        Return dtOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

        End Using

    End Function  'GetDataTable

    ''' <summary>
    ''' Equality filter as in the parameter overload of GetDataTable, followed by the checked sort.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtOperator

        Using ptm As New TraceObject

            Try

                Dim spParam As SqlParameter
                Dim lstrClauses As New List(Of String)

                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstrClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstrClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrClauses.ToArray(), " AND ")
                End If

                ' ORDER BY must follow the optional WHERE clause, which is why it is appended only
                ' after the parameter clauses are joined.
                strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        Dim dtOperator As New clsDtOperator

                        sdaDataAdapter.Fill(dtOperator)

                        Return dtOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

        End Using

    End Function  'GetDataTableSort

    ''' <summary>
    ''' Same filter rules as GetDataRowLike, LIKE for String values and "=" otherwise, but it
    ''' returns every matching row instead of only the first.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtOperator

        Using ptm As New TraceObject

            Try

                Dim spParam As SqlParameter
                Dim lstrClauses As New List(Of String)

                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf (spParam.Value) Is String Then
                        ' For example, "[fldOperatorName] LIKE @fldOperatorName" matches exactly
                        ' when the value holds no wildcard, and matches a range of names when the
                        ' value is something like "A%".
                        lstrClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstrClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrClauses.ToArray(), " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        Dim dtOperator As New clsDtOperator

                        sdaDataAdapter.Fill(dtOperator)

                        Return dtOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

        End Using

    End Function  'GetDataTableLike

    ''' <summary>
    ''' LIKE and "=" filtering as in GetDataTableLike, with the result sorted by the checked ORDER
    ''' BY text.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtOperator

        Using ptm As New TraceObject

            Try

                Dim spParam As SqlParameter
                Dim lstrClauses As New List(Of String)

                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf (spParam.Value) Is String Then
                        lstrClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstrClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrClauses.ToArray(), " AND ")
                End If

                ' Appended after WHERE. When the clause fails its check, the exception is raised
                ' before the command is built.
                strSQL &= " ORDER BY " & CheckOrderByClause(strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        Dim dtOperator As New clsDtOperator

                        sdaDataAdapter.Fill(dtOperator)

                        Return dtOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

        End Using

    End Function  'GetDataTableLikeSort

    'create a datatable based on shtfldOperatorCode
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Short) As clsDtOperator

        ' Returns a table rather than a single row, so a missing code gives an empty table instead
        ' of Nothing.
        Using ptm As New TraceObject

            Try

                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        Dim dtOperator As New clsDtOperator

                        sdaDataAdapter.Fill(dtOperator)

                        Return dtOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

        End Using

    End Function  'GetDataTable

    'create a datatable based on shtfldOperatorCode
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Short) As clsDtOperator

        Using ptm As New TraceObject

            Try

                ' The fixed code filter comes before the checked ORDER BY. Since at most the rows
                ' sharing that one code come back, the sort only matters when several rows share
                ' it.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] WHERE [fldOperatorCode] = @fldOperatorCode ORDER BY " & CheckOrderByClause(strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        Dim dtOperator As New clsDtOperator

                        sdaDataAdapter.Fill(dtOperator)

                        Return dtOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

        End Using

    End Function  'GetDataTableSort


    ''' <summary>
    ''' Loads the whole Operator table into a new clsDsOperator and returns the dataset, which the
    ''' caller then owns.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsOperator

        Using ptm As New TraceObject

            Try

                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        Dim dsOperator As New clsDsOperator

                        ' Rows go into the dataset's table named "Operator". Fill creates that
                        ' table if the dataset does not already contain one by that name.
                        sdaDataAdapter.Fill(dsOperator, "Operator")

                        Return dsOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

        End Using

    End Function  'GetDataSet

    ''' <summary>
    ''' Dataset form of the sorted whole-table read; an invalid ORDER BY is rejected before the
    ''' query runs.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsOperator

        Using ptm As New TraceObject

            Try

                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator] ORDER BY " & CheckOrderByClause(strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        Dim dsOperator As New clsDsOperator

                        sdaDataAdapter.Fill(dsOperator, "Operator")

                        Return dsOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

        End Using

    End Function  'GetDataSetSort

    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsOperator

        Using ptm As New TraceObject

            Try

                Dim spParam As SqlParameter
                Dim lstrClauses As New List(Of String)

                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode] FROM [Operator]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' No LIKE branch here, so string values are compared for exact equality.
                        lstrClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstrClauses.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrClauses.ToArray(), " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scmCommand)

                        Dim dsOperator As New clsDsOperator

                        ' As in GetDataSet, the rows land in the dataset's "Operator" table.
                        sdaDataAdapter.Fill(dsOperator, "Operator")

                        Return dsOperator

                    End Using  'sdaDataAdapter

                End Using  'scmCommand

            Catch exThreadAbort As ThreadAbortException
                ptm.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ptm.Exception(exError)
                Throw New ApplicationException("clsDbOperator.GetDataSet: Error retrieving data from table ""Operator"": " & exError.Message, exError)

            End Try

        End Using

    End Function  'GetDataSet

#End Region

End Class  ' clsDbOperator
