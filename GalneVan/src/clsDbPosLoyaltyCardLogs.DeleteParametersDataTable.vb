' Deletes rows from the PosLoyaltyCardLogs table in SQL Server, filters rows already held in
' memory in the typed table, and builds typed SqlParameter objects, one per column. Delete comes
' in by-key and parameter-array forms. One form opens its own connection from
' modGlobals.g_strConnectionString; the others run on a caller's open connection, with or without
' a transaction. The Param* functions name each parameter "@" plus its column name. The
' parameter-array Delete and the lookup functions strip that "@" back off to get the column, so
' the two sets are meant to be used together. Delete and lookup errors are traced and rewrapped as
' ApplicationException, with the original kept as the inner exception.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Runtime.Serialization
Imports System.Threading

Partial Public NotInheritable Class clsDbPosLoyaltyCardLogs

    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSql = "DELETE FROM [PosLoyaltyCardLogs]"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    For Each spParam In aspParams
                        ' The column name is taken from the parameter name. A name without '@'
                        ' would not match the placeholder written into the SQL, so it is rejected
                        ' before any SQL runs.
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        ' Trim removes '@' from both ends, so "@SaleID" yields "[SaleID] =
                        ' @SaleID". The bracketed column and the placeholder always come from the
                        ' same name.
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next
                    ' The WHERE clause is only appended when at least one parameter was passed.
                    If lstWhere.Count > 0 Then
                        strSql = strSql & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                    End If
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's own parameter objects are attached to this command, not
                        ' copies.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exAbort As ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' All other failures are wrapped, including the missing-'@' check thrown inside
                ' this Try. The final message then carries both this prefix and the inner message.
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Delete: Error deleting data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the single log row with the given key on a connection the caller owns. The
    ''' connection must already be open, and it is neither opened nor closed here. A key that
    ''' matches no row deletes nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidCardLogID As Guid)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "DELETE FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the UniqueIdentifier type from the Guid argument.
                    scCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exAbort As ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Delete: Error deleting data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same WHERE construction as the self-connecting overload, but runs on the caller's open
    ''' connection. No transaction is assigned to the command. ADO.NET refuses to execute it if the
    ''' connection has a pending local transaction, and the transaction overloads exist for that
    ''' case.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSql = "DELETE FROM [PosLoyaltyCardLogs]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exAbort As ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Delete: Error deleting data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes by key inside the caller's transaction. The deletion becomes permanent only if the
    ''' caller commits, and a rollback restores the row.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidCardLogID As Guid)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String = "DELETE FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exAbort As ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Delete: Error deleting data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Parameter-array delete inside the caller's transaction. As in the other parameter-array
    ''' overloads, passing no parameters deletes every row, here subject to the transaction's
    ''' commit.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSql = "DELETE FROM [PosLoyaltyCardLogs]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exAbort As ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Delete: Error deleting data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Searches an in-memory typed table, not the database, by turning each parameter into a
    ''' DataColumn filter expression. For example, ParamCardID(g) plus ParamCardLogPointsEarned(5)
    ''' gives "CardID = 'g' AND CardLogPointsEarned = 5". Returns the first row Select yields, or
    ''' Nothing when none match. With no parameters the filter is empty, and Select returns every
    ''' row.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosLoyaltyCardLogs, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyCardLogs
        Using objTrace As New modPerformance.TraceObject()
            Dim lstFilter As New List(Of String)
            Try
                Dim spParam As SqlParameter
                Dim arrRows() As clsDrPosLoyaltyCardLogs
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Strings are quoted with embedded apostrophes doubled, so the value O'Neil
                    ' becomes 'O''Neil' and cannot end the literal early.
                    If TypeOf spParam.Value Is String Then
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' CStr of a Boolean gives True or False, which the filter expression
                        ' syntax reads as Boolean literals.
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        ' Dates are written between # marks using the invariant format with seven
                        ' fractional digits, so the current culture cannot change the date text,
                        ' for example #2020-01-31 14:05:00.0000000#.
                        lstFilter.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:yyyy-MM-dd HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        lstFilter.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        ' Guids are compared through their quoted string form.
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' All conditions are joined with AND, so a row must satisfy every parameter to be
                ' returned.
                arrRows = CType(dtTable.Select(String.Join(" AND ", lstFilter.ToArray())), clsDrPosLoyaltyCardLogs())
                If arrRows Is Nothing OrElse arrRows.Length = 0 Then
                    Return Nothing
                End If
                Return arrRows(0)
            Catch exAbort As ThreadAbortException
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.LookupDataRowFromTable: Error filtering data in table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same filter as LookupDataRowFromTable but returns every match, copied into a new
    ''' typed table; the source table is left unchanged. When nothing matches, an empty table is
    ''' returned, never Nothing.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosLoyaltyCardLogs, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs
        Using objTrace As New modPerformance.TraceObject()
            Dim lstFilter As New List(Of String)
            Dim spParam As SqlParameter
            Dim arrRows() As clsDrPosLoyaltyCardLogs
            Dim drRow As clsDrPosLoyaltyCardLogs
            Dim dtResult As clsDtPosLoyaltyCardLogs
            Try
                dtResult = New clsDtPosLoyaltyCardLogs()
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        lstFilter.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:yyyy-MM-dd HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        lstFilter.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                arrRows = CType(dtTable.Select(String.Join(" AND ", lstFilter.ToArray())), clsDrPosLoyaltyCardLogs())
                If arrRows IsNot Nothing Then
                    For Each drRow In arrRows
                        ' ImportRow copies each row's values and row state into the result table
                        ' rather than moving the row, so later edits to the result do not touch
                        ' dtTable.
                        dtResult.ImportRow(drRow)
                    Next
                End If
            Catch exAbort As ThreadAbortException
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.LookupDataTableFromTable: Error filtering data in table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Each Param* function creates a parameter whose name is "@" plus the column name. That is the
    ''' form the parameter-array Delete overloads and the lookup functions need to recover the
    ''' column.
    ''' </summary>
    Friend Shared Function ParamCardLogID(ByVal guidCardLogID As Guid) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@CardLogID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidCardLogID}
    End Function

    Friend Shared Function ParamCardID(ByVal guidCardID As Guid) As SqlParameter
        Return New SqlParameter() With {.ParameterName = "@CardID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidCardID}
    End Function

    Friend Shared Function ParamCardLogTimestamp(ByVal dtCardLogTimestamp As DateTime) As SqlParameter
        ' DateTime2 keeps the full fractional seconds of the .NET DateTime instead of the coarser
        ' rounding of the older DateTime SQL type.
        Return New SqlParameter() With {.ParameterName = "@CardLogTimestamp", .SqlDbType = SqlDbType.DateTime2, .Value = dtCardLogTimestamp}
    End Function

    Friend Shared Function ParamSaleID(ByVal lngSaleID As Long?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@SaleID"
        spParam.SqlDbType = SqlDbType.BigInt
        ' A null argument is stored as DBNull.Value so ADO.NET sends SQL NULL. The lookup
        ' functions reject such a parameter.
        If Not lngSaleID.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = lngSaleID
        End If
        Return spParam
    End Function

    Friend Shared Function ParamCardLogDollarsEarned(ByVal decCardLogDollarsEarned As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@CardLogDollarsEarned"
        ' Decimal is set without Precision or Scale here, so those are left to ADO.NET's defaults.
        spParam.SqlDbType = SqlDbType.Decimal
        If Not decCardLogDollarsEarned.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decCardLogDollarsEarned
        End If
        Return spParam
    End Function

    Friend Shared Function ParamCardLogPointsEarned(ByVal lngCardLogPointsEarned As Long?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@CardLogPointsEarned"
        spParam.SqlDbType = SqlDbType.BigInt
        If Not lngCardLogPointsEarned.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = lngCardLogPointsEarned
        End If
        Return spParam
    End Function

    Friend Shared Function ParamCardLogDollarsRedeemed(ByVal decCardLogDollarsRedeemed As Decimal?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@CardLogDollarsRedeemed"
        spParam.SqlDbType = SqlDbType.Decimal
        If Not decCardLogDollarsRedeemed.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decCardLogDollarsRedeemed
        End If
        Return spParam
    End Function

    Friend Shared Function ParamCardLogPointsRedeemed(ByVal lngCardLogPointsRedeemed As Long?) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@CardLogPointsRedeemed"
        spParam.SqlDbType = SqlDbType.BigInt
        If Not lngCardLogPointsRedeemed.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = lngCardLogPointsRedeemed
        End If
        Return spParam
    End Function

	''' <summary>Represents the strongly named DataTable class.</summary>
	Partial Public Class clsDtPosLoyaltyCardLogs
		Inherits TypedTableBase(Of clsDrPosLoyaltyCardLogs)

        ''' <summary>
        ''' Names the table and builds its columns inside BeginInit/EndInit, so the column setup is
        ''' applied as one initialization step.
        ''' </summary>
        Public Sub New()
            Me.TableName = "PosLoyaltyCardLogs"
            Me.BeginInit()
            InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from another table, but CaseSensitive, Locale and Namespace
        ''' only where they differ from that table's DataSet. It reads table.DataSet directly, so
        ''' the source table must belong to a DataSet.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            Me.TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If table.Locale.ToString() <> table.DataSet.Locale.ToString() Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base constructor restores the serialized table, and InitVars then rebinds the column
        ''' fields to the restored columns so the column properties return them.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            InitVars()
        End Sub

        ''' <summary>Column object representing field [PosLoyaltyCardLogs].[CardLogID]</summary>
        Public ReadOnly Property CardLogIDColumn() As DataColumn
            Get
                Return m_dcCardLogID
            End Get
        End Property

        ''' <summary>Column object representing field [PosLoyaltyCardLogs].[CardID]</summary>
        Public ReadOnly Property CardIDColumn() As DataColumn
            Get
                Return m_dcCardID
            End Get
        End Property

        ''' <summary>Column object representing field [PosLoyaltyCardLogs].[CardLogTimestamp]</summary>
        Public ReadOnly Property CardLogTimestampColumn() As DataColumn
            Get
                Return m_dcCardLogTimestamp
            End Get
        End Property

        ''' <summary>Column object representing field [PosLoyaltyCardLogs].[SaleID]</summary>
        Public ReadOnly Property SaleIDColumn() As DataColumn
            Get
                Return m_dcSaleID
            End Get
        End Property

        ''' <summary>Column object representing field [PosLoyaltyCardLogs].[CardLogDollarsEarned]</summary>
        Public ReadOnly Property CardLogDollarsEarnedColumn() As DataColumn
            Get
                Return m_dcCardLogDollarsEarned
            End Get
        End Property

        ''' <summary>Column object representing field [PosLoyaltyCardLogs].[CardLogPointsEarned]</summary>
        Public ReadOnly Property CardLogPointsEarnedColumn() As DataColumn
            Get
                Return m_dcCardLogPointsEarned
            End Get
        End Property

        ''' <summary>Column object representing field [PosLoyaltyCardLogs].[CardLogDollarsRedeemed]</summary>
        Public ReadOnly Property CardLogDollarsRedeemedColumn() As DataColumn
            Get
                Return m_dcCardLogDollarsRedeemed
            End Get
        End Property

        ''' <summary>Column object representing field [PosLoyaltyCardLogs].[CardLogPointsRedeemed]</summary>
        Public ReadOnly Property CardLogPointsRedeemedColumn() As DataColumn
            Get
                Return m_dcCardLogPointsRedeemed
            End Get
        End Property

        ''' <summary>
        ''' Shadows the base member so Count always reports the number of rows in this table.
        ''' </summary>
        Public Shadows ReadOnly Property Count As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Returns the row at the given position already cast to the typed row class. An index
        ''' outside 0 to Count - 1 throws from the Rows collection.
        ''' </summary>
        Default Public Shadows ReadOnly Property Item(ByVal index As Integer) As clsDrPosLoyaltyCardLogs
            Get
                Return CType(Me.Rows(index), clsDrPosLoyaltyCardLogs)
            End Get
        End Property

    End Class

End Class
