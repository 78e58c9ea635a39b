' Reads and deletes rows of the [GiftCard] table through ADO.NET, and filters gift-card rows
' already held in memory. The query builders turn a list of SqlParameter objects into a WHERE
' clause. Each parameter's '@' is stripped to give a bracketed column name, and the tests are
' joined with AND, so callers build filters with the Param factory functions, whose names equal
' the column names. Fill variants load rows into the DataSet table "GiftCard". Delete variants
' either open their own connection from g_strConnectionString or run on a caller's connection and
' optional transaction. Every Fill and Delete reports caught exceptions to a TraceObject, rethrows
' thread aborts unchanged and wraps other failures in an ApplicationException that keeps the
' original as its inner exception.
Imports System.Data.SqlClient
Imports System.Globalization
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbGiftCard

  ''' <summary>
  ''' Builds a SELECT of the seven GiftCard columns, filtered by every parameter given, and runs it
  ''' on the caller's connection within stTransaction.
  ''' </summary>
  Friend Shared Sub FillLike( _
          ByVal dsDataSet As DataSet, _
          ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ByVal ParamArray aspParams() As SqlParameter)
    Using objPerformanceTrace As New TraceObject()
      Try
        Dim spParam As SqlParameter
        Dim lstConditions As New List(Of String)
        Dim strSQL As String

        strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

        ' Each parameter becomes one condition. With no parameters the loop adds nothing and the
        ' whole table is selected.
        For Each spParam In aspParams

          ' The column name is derived from the parameter name and the same name serves as the SQL
          ' placeholder, so the '@' is required; e.g. "@Code" yields [Code] compared with @Code.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          ' String values are matched with LIKE so patterns from LikeParamCode work, and every
          ' other value uses '='. Example: LikeParamCode("A1") with ParamActive(True) yields WHERE
          ' [Code] LIKE @Code AND [Active] = @Active.
          If TypeOf (spParam.Value) Is String Then
            ' Trim removes '@' from both ends of the name, not only the first character.
            lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If

        Next


        ' Conditions are joined with AND, so a row must satisfy all of them.
        If lstConditions.Count > 0 Then
          strSQL &= " WHERE " & String.Join(" AND ", lstConditions.ToArray)
        End If

        ' The same parameter objects are attached to the command, so their names must match the
        ' placeholders written into strSQL above.
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Allows the query up to 60 seconds.
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            ' Adds rows to the DataSet table named "GiftCard", creating it if absent. Rows from
            ' earlier calls stay unless the caller clears them, and if the table has a primary
            ' key, rows with matching keys are refreshed rather than duplicated.
            sdaAdapter.Fill(dsDataSet, "GiftCard")
          End Using
        End Using

      Catch ex1 As System.Threading.ThreadAbortException
        ' Thread aborts are traced and rethrown as they are, not wrapped like other errors.
        objPerformanceTrace.Exception(ex1)
        Throw

      Catch ex As Exception
        ' Any other failure is traced and wrapped here, including the ApplicationException from
        ' the '@' check above.
        objPerformanceTrace.Exception(ex)
        Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
      End Try
    End Using

  End Sub


  ''' <summary>
  ''' Same filtering as FillLike, with the result ordered by strOrderBy.
  ''' </summary>
  Friend Shared Sub FillLikeSort( _
          ByVal dsDataSet As DataSet, _
          ByVal strOrderBy As String, _
          ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ByVal ParamArray aspParams() As SqlParameter)
    Using objPerformanceTrace As New TraceObject()
      Try
        Dim spParam As SqlParameter
        Dim lstConditions As New List(Of String)
        Dim strSQL As String

        strSQL = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

        For Each spParam In aspParams

          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          If TypeOf (spParam.Value) Is String Then
            lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
          End If

        Next


        If lstConditions.Count > 0 Then
          strSQL &= " WHERE " & String.Join(" AND ", lstConditions.ToArray)
        End If

        ' strOrderBy is inserted verbatim after any WHERE clause. It must be a complete ORDER BY
        ' list such as "[Code] DESC".
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        ' With an empty or Nothing strOrderBy the clause becomes ORDER BY (SELECT NULL). This
        ' keeps the statement valid without imposing any row order.
        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            sdaAdapter.Fill(dsDataSet, "GiftCard")
          End Using
        End Using

      Catch ex1 As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(ex1)
        Throw

      Catch ex As Exception
        objPerformanceTrace.Exception(ex)
        Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
      End Try
    End Using

  End Sub

  ''' <summary>
  ''' Loads the rows whose [GiftCardID] equals intGiftCardID into the "GiftCard" table of dsDataSet.
  ''' An ID with no match adds no rows and raises no error.
  ''' </summary>
  Friend Shared Sub Fill( _
          ByVal dsDataSet As DataSet, _
          ByVal scConnection As SqlConnection, _
          ByVal stTransaction As SqlTransaction, _
          ByVal intGiftCardID As Integer)
    Using objPerformanceTrace As New TraceObject()
      Try

        Dim strSQL As String = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' AddWithValue infers an Int parameter from the Integer argument.
          scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
          Using sdaAdapter As New SqlDataAdapter(scCommand)
            sdaAdapter.Fill(dsDataSet, "GiftCard")
          End Using
        End Using

      Catch ex1 As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(ex1)
        Throw

      Catch ex As Exception
        objPerformanceTrace.Exception(ex)
        Throw New ApplicationException("clsDbGiftCard.Fill: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
      End Try
    End Using

  End Sub

  ''' <summary>
  ''' Opens its own connection from g_strConnectionString, so this delete is not part of any
  ''' transaction the caller holds.
  ''' </summary>
  Friend Shared Sub Delete( _
      ByVal intGiftCardID As Integer)
    Using objPerformanceTrace As New TraceObject()
      Try

        Const strSQL As String = _
                "DELETE FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"

        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 60
            scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
            ' The affected-row count is discarded, so deleting an ID that has no row raises no
            ' error.
            scCommand.ExecuteNonQuery()
          End Using

          ' End Using also closes the connection on dispose, including when ExecuteNonQuery
          ' throws.
          scConnection.Close()

        End Using
      Catch ex1 As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(ex1)
        Throw

      Catch ex As Exception
        objPerformanceTrace.Exception(ex)
        Throw New ApplicationException("clsDbGiftCard.Delete: Error deleting data from table ""GiftCard"": " & ex.Message, ex)
      End Try
    End Using

  End Sub

  ''' <summary>
  ''' Deletes rows matching every given parameter by equality, on a fresh connection. With no
  ''' parameters no WHERE is added, and the statement deletes every row of the table.
  ''' </summary>
  Friend Shared Sub Delete( _
      ByVal ParamArray aspParams() As SqlParameter)

    Using objPerformanceTrace As New TraceObject()
      Try
        Dim spParam As SqlParameter
        Dim lstConditions As New List(Of String)
        Dim strSQL As String

        strSQL = "DELETE FROM [GiftCard]"

        Using scConnection As New SqlConnection(g_strConnectionString)
          ' The connection opens before the names are validated. A bad name throws with it open,
          ' and End Using still closes it.
          scConnection.Open()

          For Each spParam In aspParams

            If Not spParam.ParameterName.StartsWith("@") Then
              Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
            End If

            ' Unlike the Fill builders, every condition here uses '=', even for strings. A
            ' '%'-wrapped value from LikeParamCode is therefore compared as literal text.
            lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

          Next

          If lstConditions.Count > 0 Then
            strSQL &= " WHERE " & String.Join(" AND ", lstConditions.ToArray)
          End If

          Using scCommand As New SqlCommand(strSQL, scConnection)
            scCommand.CommandTimeout = 60
            scCommand.Parameters.AddRange(aspParams)
            scCommand.ExecuteNonQuery()
          End Using

          scConnection.Close()

        End Using

      Catch ex1 As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(ex1)
        Throw

      Catch ex As Exception
        objPerformanceTrace.Exception(ex)
        Throw New ApplicationException("clsDbGiftCard.Delete: Error deleting data from table ""GiftCard"": " & ex.Message, ex)
      End Try
    End Using

  End Sub

  ''' <summary>
  ''' Uses the caller's connection, which must already be open because ExecuteNonQuery does not open
  ''' it; it is left open afterwards. No transaction is attached, so ADO.NET rejects the command if
  ''' the connection has a pending local transaction.
  ''' </summary>
  Friend Shared Sub Delete( _
      ByVal scConnection As SqlConnection, _
      ByVal intGiftCardID As Integer)
    Using objPerformanceTrace As New TraceObject()
      Try

        Const strSQL As String = _
                "DELETE FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"

        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
          scCommand.ExecuteNonQuery()
        End Using

      Catch ex1 As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(ex1)
        Throw

      Catch ex As Exception
        objPerformanceTrace.Exception(ex)
        Throw New ApplicationException("clsDbGiftCard.Delete: Error deleting data from table ""GiftCard"": " & ex.Message, ex)
      End Try
    End Using


  End Sub

  ''' <summary>
  ''' Same condition building as the parameter-list Delete, run on the caller's open connection
  ''' without a transaction. An empty parameter list deletes all rows.
  ''' </summary>
  Friend Shared Sub Delete( _
      ByVal scConnection As SqlConnection, _
      ByVal ParamArray aspParams() As SqlParameter)

    Using objPerformanceTrace As New TraceObject()
      Try

        Dim spParam As SqlParameter
        Dim lstConditions As New List(Of String)
        Dim strSQL As String

        strSQL = "DELETE FROM [GiftCard]"

        For Each spParam In aspParams

          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

        Next

        If lstConditions.Count > 0 Then
          strSQL &= " WHERE " & String.Join(" AND ", lstConditions.ToArray)
        End If

        Using scCommand As New SqlCommand(strSQL, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          scCommand.ExecuteNonQuery()
        End Using

      Catch ex1 As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(ex1)
        Throw

      Catch ex As Exception
        objPerformanceTrace.Exception(ex)
        Throw New ApplicationException("clsDbGiftCard.Delete: Error deleting data from table ""GiftCard"": " & ex.Message, ex)
      End Try
    End Using

  End Sub

  ''' <summary>
  ''' Runs inside stTransaction, so the delete becomes permanent only when the caller commits, and a
  ''' rollback undoes it.
  ''' </summary>
  Friend Shared Sub Delete( _
      ByVal scConnection As SqlConnection, _
      ByVal stTransaction As SqlTransaction, _
      ByVal intGiftCardID As Integer)
    Using objPerformanceTrace As New TraceObject()
      Try

        Const strSQL As String = _
                "DELETE FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
          scCommand.ExecuteNonQuery()
        End Using

      Catch ex1 As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(ex1)
        Throw

      Catch ex As Exception
        objPerformanceTrace.Exception(ex)
        Throw New ApplicationException("clsDbGiftCard.Delete: Error deleting data from table ""GiftCard"": " & ex.Message, ex)
      End Try
    End Using


  End Sub

  ''' <summary>
  ''' Parameter-list delete within the caller's transaction. Conditions are equality tests joined
  ''' with AND, and no parameters means no WHERE clause.
  ''' </summary>
  Friend Shared Sub Delete( _
      ByVal scConnection As SqlConnection, _
      ByVal stTransaction As SqlTransaction, _
      ByVal ParamArray aspParams() As SqlParameter)

    Using objPerformanceTrace As New TraceObject()
      Try

        Dim spParam As SqlParameter
        Dim lstConditions As New List(Of String)
        Dim strSQL As String

        strSQL = "DELETE FROM [GiftCard]"

        For Each spParam In aspParams

          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

        Next

        If lstConditions.Count > 0 Then
          strSQL &= " WHERE " & String.Join(" AND ", lstConditions.ToArray)
        End If

        Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          scCommand.ExecuteNonQuery()
        End Using

      Catch ex1 As System.Threading.ThreadAbortException
        objPerformanceTrace.Exception(ex1)
        Throw

      Catch ex As Exception
        objPerformanceTrace.Exception(ex)
        Throw New ApplicationException("clsDbGiftCard.Delete: Error deleting data from table ""GiftCard"": " & ex.Message, ex)
      End Try
    End Using

  End Sub

  ''' <summary>
  ''' Filters an in-memory clsDtGiftCard with DataTable.Select instead of querying the server, and
  ''' returns the first matching row or Nothing. Select expressions take no parameters, so each
  ''' value is written into the filter as a literal.
  ''' </summary>
  Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtGiftCard, _
    ByVal ParamArray aspParams() As SqlParameter) As clsDrGiftCard
    Using objPerformanceTrace As New TraceObject()
      Dim lstConditions As New List(Of String)
      Dim spParam As SqlParameter

      Try
        For Each spParam In aspParams

          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          If TypeOf (spParam.Value) Is String Then
            ' Substring(1) drops only the first character to get the column name. Strings are
            ' quoted with embedded quotes doubled, e.g. O'Neil becomes 'O''Neil'.
            lstConditions.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")

          ElseIf TypeOf (spParam.Value) Is Boolean Then
            ' CStr of a Boolean gives "True" or "False", which the expression syntax accepts.
            lstConditions.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))

          ElseIf TypeOf (spParam.Value) Is Date Then
            ' Dates are formatted with the invariant culture inside # delimiters, so month-day
            ' order does not follow the thread culture. Seven fractional digits keep the full
            ' DateTime precision.
            lstConditions.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))

          ElseIf IsNumeric(spParam.Value) Then
            ' Strings, Booleans and dates are caught by earlier branches, so this branch handles
            ' the remaining numeric values. Invariant formatting writes 12.5 as "12.5" in every
            ' culture.
            lstConditions.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))

          ElseIf TypeOf (spParam.Value) Is System.Guid Then
            ' A Guid is compared as a quoted string literal of its default text form.
            lstConditions.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")

          Else
            ' Any other value type is rejected, so only the types tested above can be looked up.
            Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")

          End If

        Next

        ' With no parameters the filter is an empty string, and Select then returns every row.
        ' Only the first row is used by this function.
        Dim rows() As clsDrGiftCard = _
                DirectCast(dtTable.Select(String.Join(" AND ", lstConditions.ToArray)), clsDrGiftCard())

        ' rows(0) is the first match in Select's default order, not the row with any particular
        ' key.
        If rows Is Nothing OrElse rows.Length = 0 Then
          Return Nothing
        Else
          Return rows(0)
        End If

      Catch ex1 As System.Threading.ThreadAbortException
        ' Unlike the Fill and Delete methods, thread aborts here are rethrown without being
        ' traced.
        Throw

      Catch ex As Exception
        objPerformanceTrace.Exception(ex)
        Throw New ApplicationException("clsDbGiftCard.LookupDataRowFromTable: Error filtering data in table ""GiftCard"": " & ex.Message, ex)
      End Try
    End Using


  End Function


  ''' <summary>
  ''' Builds the same filter as LookupDataRowFromTable but copies every matching row into a new
  ''' clsDtGiftCard. When nothing matches it returns an empty table, not Nothing.
  ''' </summary>
  Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtGiftCard, _
    ByVal ParamArray aspParams() As SqlParameter) As clsDtGiftCard
    Using objPerformanceTrace As New TraceObject
      Dim lstConditions As New List(Of String)

      Try
        Dim dtResult As New clsDtGiftCard
        Dim spParam As SqlParameter

        For Each spParam In aspParams

          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If

          If TypeOf (spParam.Value) Is String Then
            lstConditions.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")

          ElseIf TypeOf (spParam.Value) Is Boolean Then
            lstConditions.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))

          ElseIf TypeOf (spParam.Value) Is Date Then
            lstConditions.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))

          ElseIf IsNumeric(spParam.Value) Then
            lstConditions.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))

          ElseIf TypeOf (spParam.Value) Is System.Guid Then
            lstConditions.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")

          Else
            Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")

          End If

        Next

        Dim rows() As clsDrGiftCard = DirectCast(dtTable.Select(String.Join(" AND ", lstConditions.ToArray)), clsDrGiftCard())
        If rows IsNot Nothing Then
          For Each drSource As clsDrGiftCard In rows
            ' ImportRow copies each row's values and RowState into dtResult and leaves the source
            ' row in dtTable. Edits to the copies do not reach dtTable.
            dtResult.ImportRow(drSource)
          Next
        End If
        Return dtResult

      Catch ex1 As System.Threading.ThreadAbortException
        Throw

      Catch ex As Exception
        objPerformanceTrace.Exception(ex)
        Throw New ApplicationException("clsDbGiftCard.LookupDataTableFromTable: Error filtering data in table ""GiftCard"": " & ex.Message, ex)
      End Try
    End Using

  End Function


  ''' <summary>
  ''' The parameter names built by these factories equal the column names, which the WHERE builders
  ''' above rely on to derive [Column] from each name.
  ''' </summary>
  Friend Shared Function ParamGiftCardID( _
          ByVal intGiftCardID As Integer) As SqlParameter
    Return New SqlParameter() With _
    {
      .ParameterName = "@GiftCardID", _
      .SqlDbType = SqlDbType.Int, _
      .Value = intGiftCardID _
    }
  End Function

  Friend Shared Function ParamCode( _
          ByVal strCode As String) As SqlParameter
    Return New SqlParameter() With _
    {
      .ParameterName = "@Code", _
      .SqlDbType = SqlDbType.VarChar, _
      .Value = strCode _
    }
  End Function

  ''' <summary>
  ''' Escapes LIKE wildcards by bracketing them, then wraps the text in '%' for a contains match;
  ''' e.g. "A_1" becomes "%A[_]1%", so '_' matches only a literal underscore. '[' is replaced first
  ''' so the brackets added later are not escaped again. The wildcards only take effect in FillLike
  ''' and FillLikeSort.
  ''' </summary>
  Friend Shared Function LikeParamCode( _
          ByVal strCode As String) As SqlParameter
    Return New SqlParameter() With _
    {
      .ParameterName = "@Code", _
      .SqlDbType = SqlDbType.VarChar, _
      .Value = "%" & strCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%" _
    }
  End Function

  ''' <summary>
  ''' DateTime2 carries the full precision of a .NET Date value.
  ''' </summary>
  Friend Shared Function ParamCreated( _
          ByVal dtCreated As Date) As SqlParameter
    Return New SqlParameter() With _
    {
      .ParameterName = "@Created", _
      .SqlDbType = SqlDbType.DateTime2, _
      .Value = dtCreated _
    }
  End Function

  Friend Shared Function ParamActivated( _
          ByVal dtActivated As Date?) As SqlParameter
    Dim spResult As New SqlParameter()
    spResult.ParameterName = "@Activated"
    spResult.SqlDbType = SqlDbType.DateTime2
    ' Nothing is sent as DBNull.Value because ADO.NET does not treat a parameter whose Value is
    ' Nothing as a database NULL.
    If Not dtActivated.HasValue Then
      spResult.Value = DBNull.Value
    Else
      spResult.Value = dtActivated
    End If
    Return spResult
  End Function

  Friend Shared Function ParamInitialValue( _
          ByVal decInitialValue As Decimal?) As SqlParameter
    Dim spResult As New SqlParameter()
    spResult.ParameterName = "@InitialValue"
    spResult.SqlDbType = SqlDbType.Decimal
    ' A missing amount becomes DBNull.Value, the same handling as ParamActivated.
    If Not decInitialValue.HasValue Then
      spResult.Value = DBNull.Value
    Else
      spResult.Value = decInitialValue
    End If
    Return spResult
  End Function

  Friend Shared Function ParamCurrentValue( _
          ByVal decCurrentValue As Decimal?) As SqlParameter
    Dim spResult As New SqlParameter()
    spResult.ParameterName = "@CurrentValue"
    spResult.SqlDbType = SqlDbType.Decimal
    ' A missing amount becomes DBNull.Value, as in ParamInitialValue.
    If Not decCurrentValue.HasValue Then
      spResult.Value = DBNull.Value
    Else
      spResult.Value = decCurrentValue
    End If
    Return spResult
  End Function

  ''' <summary>
  ''' Bit parameter for the [Active] column. With FillLike, a Boolean value produces an '=' test
  ''' rather than LIKE.
  ''' </summary>
  Friend Shared Function ParamActive( _
          ByVal blnActive As Boolean) As SqlParameter
    Return New SqlParameter() With _
    {
      .ParameterName = "@Active", _
      .SqlDbType = SqlDbType.Bit, _
      .Value = blnActive _
    }
  End Function

  Partial Public Class clsDtGiftCard
    Inherits TypedTableBase(Of clsDrGiftCard)

    ''' <summary>
    ''' Backing fields for the read-only *Column properties, one per column in the SELECT list used
    ''' by the Fill methods.
    ''' </summary>
    Private m_dcGiftCardID As DataColumn
    Private m_dcCode As DataColumn
    Private m_dcCreated As DataColumn
    Private m_dcActivated As DataColumn
    Private m_dcInitialValue As DataColumn
    Private m_dcCurrentValue As DataColumn
    Private m_dcActive As DataColumn

    Public Sub New()
      MyBase.New()
      ' "GiftCard" matches the table name that the Fill methods pass to SqlDataAdapter.Fill.
      Me.TableName = "GiftCard"
      ' InitClass runs between BeginInit and EndInit.
      Me.BeginInit()
      InitClass()
      Me.EndInit()
    End Sub

    ''' <summary>
    ''' Copies table-level settings from an existing table. table must belong to a DataSet, because
    ''' table.DataSet is dereferenced below.
    ''' </summary>
    Friend Sub New(ByVal table As DataTable)
      Me.TableName = table.TableName
      ' CaseSensitive, Locale and Namespace are copied only when they differ from the owning
      ' DataSet, so matching values are left as they are.
      If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
        Me.CaseSensitive = table.CaseSensitive
      End If
      If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
        Me.Locale = table.Locale
      End If
      If (table.Namespace <> table.DataSet.Namespace) Then
        Me.Namespace = table.Namespace
      End If
      Me.Prefix = table.Prefix
      Me.MinimumCapacity = table.MinimumCapacity
    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
      ' Runs InitVars after the base class has deserialized the table.
      InitVars()
    End Sub

    Public ReadOnly Property GiftCardIDColumn() As DataColumn
      Get
        Return m_dcGiftCardID
      End Get
    End Property
    Public ReadOnly Property CodeColumn() As DataColumn
      Get
        Return m_dcCode
      End Get
    End Property
    Public ReadOnly Property CreatedColumn() As DataColumn
      Get
        Return m_dcCreated
      End Get
    End Property
    Public ReadOnly Property ActivatedColumn() As DataColumn
      Get
        Return m_dcActivated
      End Get
    End Property
    Public ReadOnly Property InitialValueColumn() As DataColumn
      Get
        Return m_dcInitialValue
      End Get
    End Property
    Public ReadOnly Property CurrentValueColumn() As DataColumn
      Get
        Return m_dcCurrentValue
      End Get
    End Property
    Public ReadOnly Property ActiveColumn() As DataColumn
      Get
        Return m_dcActive
      End Get
    End Property

    Public ReadOnly Property Count() As Integer
      Get
        ' Rows.Count includes rows marked Deleted until AcceptChanges removes them.
        Return Me.Rows.Count
      End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrGiftCard
      Get
        ' index is a position in Rows, not a GiftCardID, and a position out of range throws
        ' IndexOutOfRangeException.
        Return CType(Me.Rows(index), clsDrGiftCard)
      End Get
    End Property


    Public Event GiftCardRowChanging As GiftCardRowChangeEventHandler

  End Class

End Class
