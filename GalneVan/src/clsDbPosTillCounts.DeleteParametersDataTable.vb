' Reads, deletes and filters rows of the PosTillCounts table, and builds typed SqlParameter
' objects whose names double as column names. The parameter-driven methods turn each "@Name"
' parameter into a "[Name] = @Name" term, or a LIKE term for string values when filling, and join
' the terms with AND, so a parameter from the Param* builders selects its own column. The Delete
' overloads differ in who owns the connection: the two without a connection argument open and
' close their own from the global connection string, and the others use the caller's connection
' and, where given, its transaction. Each database method records exceptions on a trace object,
' rethrows thread aborts unchanged and wraps other errors in an ApplicationException naming the
' table. The nested typed table names itself "PosTillCounts", the table name Fill writes into, and
' exposes its six columns and rows through typed accessors.
Option Strict On
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.ComponentModel

Partial Public NotInheritable Class clsDbPosTillCounts

 Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
  Using objTrace As New modPerformance.TraceObject()
   Try
    Dim strSQL As String
    Dim spParam As SqlParameter
    Dim lstWhere As New List(Of String)

    strSQL = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
    For Each spParam In aspParams
     ' The name check runs before any SQL is sent, so a bad name fails without reaching the
     ' database. Trimming the '@' gives the bracketed column name.
     If Not spParam.ParameterName.StartsWith("@") Then
      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
     End If
     If TypeOf spParam.Value Is String Then
      lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
     Else
      lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
     End If
    Next
    ' With no parameters there is no WHERE clause, so every row of the table is read.
    If lstWhere.Count > 0 Then
     strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
    End If
    ' strOrderBy is appended verbatim, so it must be a column list.
    strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

    ' The command joins the caller's transaction, and the parameters added here are the same
    ' objects whose names built the placeholders above, so each placeholder finds its value.
    Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
     cmd.CommandTimeout = 60
     cmd.Parameters.AddRange(aspParams)
     Using da As New SqlDataAdapter(cmd)
      ' Fill appends rows to the "PosTillCounts" table inside dsDataSet and creates that table if
      ' it is absent.
      da.Fill(dsDataSet, "PosTillCounts")
     End Using
    End Using
   Catch ex As System.Threading.ThreadAbortException
    objTrace.Exception(ex)
    Throw
   Catch ex As Exception
    objTrace.Exception(ex)
    Throw New ApplicationException("clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
   End Try
  End Using
 End Sub

 ''' <summary>
 ''' Reads only the rows whose TillCountID equals the argument. When nothing matches, nothing is
 ''' added to the DataSet and no error is raised.
 ''' </summary>
 Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intTillCountID As Integer)
  Using objTrace As New modPerformance.TraceObject()
   Try
    Dim strSQL As String = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID"
    Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
     cmd.CommandTimeout = 60
     cmd.Parameters.AddWithValue("@TillCountID", intTillCountID)
     Using da As New SqlDataAdapter(cmd)
      da.Fill(dsDataSet, "PosTillCounts")
     End Using
    End Using
   Catch ex As System.Threading.ThreadAbortException
    objTrace.Exception(ex)
    Throw
   Catch ex As Exception
    objTrace.Exception(ex)
    Throw New ApplicationException("clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
   End Try
  End Using
 End Sub

 ''' <summary>
 ''' Opens its own connection from the global connection string, so this delete is not part of any
 ''' caller transaction. The Using block disposes the connection even when the delete throws.
 ''' </summary>
 Friend Shared Sub Delete(ByVal intTillCountID As Integer)
  Using objTrace As New modPerformance.TraceObject()
   Try
    Dim strSQL As String = "DELETE FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID"
    Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
     scConnection.Open()
     Using cmd As New SqlCommand(strSQL, scConnection)
      cmd.CommandTimeout = 60
      cmd.Parameters.AddWithValue("@TillCountID", intTillCountID)
      cmd.ExecuteNonQuery()
     End Using
     ' Closing explicitly has the same effect the end of the Using block would have.
     scConnection.Close()
    End Using
   Catch ex As System.Threading.ThreadAbortException
    objTrace.Exception(ex)
    Throw
   Catch ex As Exception
    objTrace.Exception(ex)
    Throw New ApplicationException("clsDbPosTillCounts.Delete: Error deleting data from table ""PosTillCounts"": " & ex.Message, ex)
   End Try
  End Using
 End Sub

 Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
  Using objTrace As New modPerformance.TraceObject()
   Try
    Dim strSQL As String
    Dim spParam As SqlParameter
    Dim lstWhere As New List(Of String)

    strSQL = "DELETE FROM [PosTillCounts]"
    Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
     ' The connection is opened before the names are checked, so a bad name throws with the
     ' connection open; the Using block still disposes it.
     scConnection.Open()
     For Each spParam In aspParams
      If Not spParam.ParameterName.StartsWith("@") Then
       Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
      End If
      lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
     Next
     If lstWhere.Count > 0 Then
      strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
     End If
     Using cmd As New SqlCommand(strSQL, scConnection)
      cmd.CommandTimeout = 60
      cmd.Parameters.AddRange(aspParams)
      cmd.ExecuteNonQuery()
     End Using
     scConnection.Close()
    End Using
   Catch ex As System.Threading.ThreadAbortException
    objTrace.Exception(ex)
    Throw
   Catch ex As Exception
    objTrace.Exception(ex)
    Throw New ApplicationException("clsDbPosTillCounts.Delete: Error deleting data from table ""PosTillCounts"": " & ex.Message, ex)
   End Try
  End Using
 End Sub

 ''' <summary>
 ''' The caller's connection must already be open and is left open. No transaction is attached, so
 ''' if the connection has a pending local transaction, ExecuteNonQuery throws; use the transaction
 ''' overloads in that case.
 ''' </summary>
 Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal intTillCountID As Integer)
  Using objTrace As New modPerformance.TraceObject()
   Try
    Dim strSQL As String = "DELETE FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID"
    Using cmd As New SqlCommand(strSQL, scConnection)
     cmd.CommandTimeout = 60
     cmd.Parameters.AddWithValue("@TillCountID", intTillCountID)
     cmd.ExecuteNonQuery()
    End Using
   Catch ex As System.Threading.ThreadAbortException
    objTrace.Exception(ex)
    Throw
   Catch ex As Exception
    objTrace.Exception(ex)
    Throw New ApplicationException("clsDbPosTillCounts.Delete: Error deleting data from table ""PosTillCounts"": " & ex.Message, ex)
   End Try
  End Using
 End Sub

 ''' <summary>
 ''' Same clause building as the self-connecting parameter overload, but on the caller's open
 ''' connection. An empty parameter list deletes every row.
 ''' </summary>
 Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
  Using objTrace As New modPerformance.TraceObject()
   Try
    Dim strSQL As String
    Dim spParam As SqlParameter
    Dim lstWhere As New List(Of String)

    strSQL = "DELETE FROM [PosTillCounts]"
    For Each spParam In aspParams
     If Not spParam.ParameterName.StartsWith("@") Then
      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
     End If
     lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
    Next
    If lstWhere.Count > 0 Then
     strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
    End If
    Using cmd As New SqlCommand(strSQL, scConnection)
     cmd.CommandTimeout = 60
     cmd.Parameters.AddRange(aspParams)
     cmd.ExecuteNonQuery()
    End Using
   Catch ex As System.Threading.ThreadAbortException
    objTrace.Exception(ex)
    Throw
   Catch ex As Exception
    objTrace.Exception(ex)
    Throw New ApplicationException("clsDbPosTillCounts.Delete: Error deleting data from table ""PosTillCounts"": " & ex.Message, ex)
   End Try
  End Using
 End Sub

 ''' <summary>
 ''' The delete runs inside the caller's transaction, so it is undone if that transaction is rolled
 ''' back.
 ''' </summary>
 Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intTillCountID As Integer)
  Using objTrace As New modPerformance.TraceObject()
   Try
    Dim strSQL As String = "DELETE FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID"
    Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
     cmd.CommandTimeout = 60
     cmd.Parameters.AddWithValue("@TillCountID", intTillCountID)
     cmd.ExecuteNonQuery()
    End Using
   Catch ex As System.Threading.ThreadAbortException
    objTrace.Exception(ex)
    Throw
   Catch ex As Exception
    objTrace.Exception(ex)
    Throw New ApplicationException("clsDbPosTillCounts.Delete: Error deleting data from table ""PosTillCounts"": " & ex.Message, ex)
   End Try
  End Using
 End Sub

 ''' <summary>
 ''' Transaction-bound form of the parameter delete. As in the other forms, passing no parameters
 ''' removes all rows.
 ''' </summary>
 Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
  Using objTrace As New modPerformance.TraceObject()
   Try
    Dim strSQL As String
    Dim spParam As SqlParameter
    Dim lstWhere As New List(Of String)

    strSQL = "DELETE FROM [PosTillCounts]"
    For Each spParam In aspParams
     If Not spParam.ParameterName.StartsWith("@") Then
      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
     End If
     lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
    Next
    If lstWhere.Count > 0 Then
     strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray(), " AND ")
    End If
    Using cmd As New SqlCommand(strSQL, scConnection, stTransaction)
     cmd.CommandTimeout = 60
     cmd.Parameters.AddRange(aspParams)
     cmd.ExecuteNonQuery()
    End Using
   Catch ex As System.Threading.ThreadAbortException
    objTrace.Exception(ex)
    Throw
   Catch ex As Exception
    objTrace.Exception(ex)
    Throw New ApplicationException("clsDbPosTillCounts.Delete: Error deleting data from table ""PosTillCounts"": " & ex.Message, ex)
   End Try
  End Using
 End Sub

 ''' <summary>
 ''' Filters an in-memory typed table with a DataTable.Select expression and never queries the
 ''' database. Each parameter becomes a "Column = literal" term formatted by its value's type.
 ''' Returns the first matching row, or Nothing when none match; for example, ParamTillCountID(12)
 ''' filters with "TillCountID = 12".
 ''' </summary>
 Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosTillCounts, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosTillCounts
  Using objTrace As New modPerformance.TraceObject()
   Dim lstFilter As New List(Of String)
   Try
    Dim spParam As SqlParameter
    Dim adrRows() As clsDrPosTillCounts

    For Each spParam In aspParams
     ' Substring(1) below drops just this leading '@' to get the column name.
     If Not spParam.ParameterName.StartsWith("@") Then
      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
     End If
     If TypeOf spParam.Value Is String Then
      ' Single quotes are doubled inside the literal, so a value such as O'Neil becomes 'O''Neil'
      ' and cannot end the string early.
      lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
     ElseIf TypeOf spParam.Value Is Boolean Then
      ' CStr on a Boolean yields "True" or "False", which the filter expression accepts as
      ' literals.
      lstFilter.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
     ElseIf TypeOf spParam.Value Is DateTime Then
      ' Dates use the #...# literal form with invariant month/day/year order and seven fractional
      ' digits, so a value matches only at the same tick.
      lstFilter.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
     ElseIf IsNumeric(spParam.Value) Then
      lstFilter.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
     ElseIf TypeOf spParam.Value Is Guid Then
      lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
     Else
      ' DBNull and every other type not listed above stop the lookup here, so a null value cannot
      ' be matched.
      Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
     End If
    Next

    ' With no parameters the filter is empty and Select returns all rows, so the first row of the
    ' table comes back. The cast requires the selected rows to be clsDrPosTillCounts.
    adrRows = CType(dtTable.Select(String.Join(" AND ", lstFilter.ToArray())), clsDrPosTillCounts())
    If adrRows Is Nothing OrElse adrRows.Length = 0 Then
     Return Nothing
    End If
    ' Without a sort argument, "first" follows the order in which Select returns rows.
    Return adrRows(0)
   Catch ex As System.Threading.ThreadAbortException
    ' Unlike the database methods, this path does not record the abort on the trace object.
    Throw
   Catch ex As Exception
    objTrace.Exception(ex)
    Throw New ApplicationException("clsDbPosTillCounts.LookupDataRowFromTable: Error filtering data in table ""PosTillCounts"": " & ex.Message, ex)
   End Try
  End Using
 End Function

 ''' <summary>
 ''' Uses the same filter building as LookupDataRowFromTable but copies every match into a new typed
 ''' table. With no matches it returns an empty table, not Nothing.
 ''' </summary>
 Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosTillCounts, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCounts
  Using objTrace As New modPerformance.TraceObject()
   Dim lstFilter As New List(Of String)
   Dim spParam As SqlParameter
   Dim adrRows() As clsDrPosTillCounts
   Dim drRow As clsDrPosTillCounts
   Dim dtResult As clsDtPosTillCounts
   Try
    dtResult = New clsDtPosTillCounts()
    For Each spParam In aspParams
     If Not spParam.ParameterName.StartsWith("@") Then
      Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
     End If
     If TypeOf spParam.Value Is String Then
      lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
     ElseIf TypeOf spParam.Value Is Boolean Then
      lstFilter.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
     ElseIf TypeOf spParam.Value Is DateTime Then
      lstFilter.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
     ElseIf IsNumeric(spParam.Value) Then
      lstFilter.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
     ElseIf TypeOf spParam.Value Is Guid Then
      lstFilter.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
     Else
      Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
     End If
    Next

    adrRows = CType(dtTable.Select(String.Join(" AND ", lstFilter.ToArray())), clsDrPosTillCounts())
    If adrRows IsNot Nothing Then
     For Each drRow In adrRows
      ' ImportRow copies each row, so changes to the result leave dtTable untouched; the copy
      ' keeps the row's state and original values.
      dtResult.ImportRow(drRow)
     Next
    End If
   Catch ex As System.Threading.ThreadAbortException
    Throw
   Catch ex As Exception
    objTrace.Exception(ex)
    Throw New ApplicationException("clsDbPosTillCounts.LookupDataTableFromTable: Error filtering data in table ""PosTillCounts"": " & ex.Message, ex)
   End Try
   Return dtResult
  End Using
 End Function

 Friend Shared Function ParamTillCountID(ByVal intTillCountID As Integer) As SqlParameter
  Return New SqlParameter() With {.ParameterName = "@TillCountID", .SqlDbType = SqlDbType.Int, .Value = intTillCountID}
 End Function

 Friend Shared Function ParamfldSalesShiftID(ByVal lngfldSalesShiftID As Long) As SqlParameter
  Return New SqlParameter() With {.ParameterName = "@fldSalesShiftID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldSalesShiftID}
 End Function

 Friend Shared Function ParamDenominationID(ByVal intDenominationID As Integer) As SqlParameter
  Return New SqlParameter() With {.ParameterName = "@DenominationID", .SqlDbType = SqlDbType.Int, .Value = intDenominationID}
 End Function

 Friend Shared Function ParamCount(ByVal intCount As Integer) As SqlParameter
  Return New SqlParameter() With {.ParameterName = "@Count", .SqlDbType = SqlDbType.Int, .Value = intCount}
 End Function

 Friend Shared Function ParamValue(ByVal decValue As Decimal) As SqlParameter
  Return New SqlParameter() With {.ParameterName = "@Value", .SqlDbType = SqlDbType.Decimal, .Value = decValue}
 End Function

 Friend Shared Function ParamTotalValue(ByVal decTotalValue As Decimal) As SqlParameter
  Return New SqlParameter() With {.ParameterName = "@TotalValue", .SqlDbType = SqlDbType.Decimal, .Value = decTotalValue}
 End Function

 '______________________________________________________________
 Partial Public Class clsDtPosTillCounts
  Inherits TypedTableBase(Of clsDrPosTillCounts)

  ''' <summary>
  ''' TableName is set before the columns are initialised, so a new table carries the same
  ''' "PosTillCounts" name that Fill writes into.
  ''' </summary>
  Public Sub New()
   MyBase.New()
   Me.TableName = "PosTillCounts"
   Me.BeginInit()
   Me.InitClass()
   Me.EndInit()
  End Sub

  ''' <summary>
  ''' Copies only the case sensitivity, locale and namespace settings that differ from the owning
  ''' DataSet's, so values inherited from the DataSet stay inherited. table.DataSet is dereferenced
  ''' and must not be Nothing. Columns and rows are not copied.
  ''' </summary>
  Friend Sub New(ByVal table As DataTable)
   MyBase.New()
   Me.TableName = table.TableName

   If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
    Me.CaseSensitive = table.CaseSensitive
   End If

   If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
    Me.Locale = table.Locale
   End If

   If (table.Namespace <> table.DataSet.Namespace) Then
    Me.Namespace = table.Namespace
   End If

   Me.Prefix = table.Prefix
   Me.MinimumCapacity = table.MinimumCapacity
  End Sub

  ''' <summary>
  ''' InitVars runs only after the base constructor has restored the serialized table.
  ''' </summary>
  Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
   MyBase.New(info, context)
   Me.InitVars()
  End Sub

  ''' <summary>
  ''' The column accessors return stored DataColumn fields rather than looking the columns up by
  ''' name on each call.
  ''' </summary>
  Public ReadOnly Property TillCountIDColumn() As DataColumn
   Get
    Return Me.m_dcTillCountID
   End Get
  End Property

  Public ReadOnly Property fldSalesShiftIDColumn() As DataColumn
   Get
    Return Me.m_dcfldSalesShiftID
   End Get
  End Property

  Public ReadOnly Property DenominationIDColumn() As DataColumn
   Get
    Return Me.m_dcDenominationID
   End Get
  End Property

  Public ReadOnly Property CountColumn() As DataColumn
   Get
    Return Me.m_dcCount
   End Get
  End Property

  Public ReadOnly Property ValueColumn() As DataColumn
   Get
    Return Me.m_dcValue
   End Get
  End Property

  Public ReadOnly Property TotalValueColumn() As DataColumn
   Get
    Return Me.m_dcTotalValue
   End Get
  End Property

  ''' <summary>
  ''' Rows.Count includes rows marked as deleted until changes are accepted.
  ''' </summary>
  Public ReadOnly Property Count() As Integer
   Get
    Return Me.Rows.Count
   End Get
  End Property

  ''' <summary>
  ''' Casts the row at the given position to the typed row, so an index outside the Rows collection
  ''' throws from Rows itself.
  ''' </summary>
  Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPosTillCounts
   Get
    Return CType(Me.Rows(index), clsDrPosTillCounts)
   End Get
  End Property

  Public Event PosTillCountsRowChanging As PosTillCountsRowChangeEventHandler

  Public Event PosTillCountsRowChanged As PosTillCountsRowChangeEventHandler

 End Class

End Class
