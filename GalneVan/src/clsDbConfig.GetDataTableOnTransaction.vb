' Reads rows of the SQL Server table Config (columns fldConfigKey, fldConfigValue and
' ConfigDescription) into typed ADO.NET containers: a data set, a data table or a single row. Each
' method builds a SELECT string, optionally adds a WHERE clause from the SqlParameters the caller
' passes (each parameter's name doubles as the column name, and the tests are joined with AND; the
' Like variants test string values with LIKE) and an ORDER BY, then loads the result with
' SqlDataAdapter.Fill. Except for GetRecord and GetRecordLike, every method takes a
' SqlTransaction, so the read joins the caller's transaction. Every method runs inside a
' TraceObject Using block and passes any exception to it. A ThreadAbortException is then rethrown
' unchanged, and any other exception is wrapped in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbConfig

  '''<summary>Return data for a the first record matching the specified criteria</summary>
  Friend Shared Function GetRecord(
      ByVal scConnection As SqlConnection,
      ByVal ParamArray aspParams() As SqlParameter) _
    As clsDsConfig
    ' The TraceObject is created before any work and disposed when the Using block ends, even when
    ' an exception leaves the function, so the Catch blocks below can still report to it.
    Using loTrace As New modPerformance.TraceObject
      Try
        'replace default SELECT statement (e.g. SELECT * FROM tbl) with a WHERE clause using the parameters:
        Dim lstrSQL As String
        ' Holds one "[column] = @name" fragment per parameter; when no parameters are passed it
        ' stays empty, and the query returns every row of Config.
        Dim llstCriteria As New List(Of String)

        ' No transaction is attached to this command, so scConnection must not have a pending
        ' local transaction; SqlClient refuses to run a command that lacks the transaction its
        ' connection has open.
        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

        For Each lspParam As SqlParameter In aspParams
          ' The check runs inside the Try, so a name such as "fldConfigKey" without '@' is caught
          ' by the general Catch below and reaches the caller wrapped, with
          ' "clsDbConfig.GetRecord: Error retrieving data..." in front of this message.
          If Not lspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
          ' The parameter name without its '@' becomes the column name, so it must match a Config
          ' column exactly; "@fldConfigKey" yields "[fldConfigKey] = @fldConfigKey". Trim also
          ' strips any trailing '@'.
          llstCriteria.Add("[" & lspParam.ParameterName.Trim({"@"c}) & "] = " & lspParam.ParameterName)
        Next

        ' The tests are joined with AND, so a row must pass all of them; @fldConfigKey and
        ' @fldConfigValue give "WHERE [fldConfigKey] = @fldConfigKey AND [fldConfigValue] =
        ' @fldConfigValue".
        If llstCriteria.Count > 0 Then lstrSQL &= " WHERE " & Join(llstCriteria.ToArray, " AND ")

        Using lcmCommand As New SqlCommand(lstrSQL, scConnection)
          ' The timeout is in seconds, twice SqlCommand's default of 30; every method here uses
          ' the same value.
          lcmCommand.CommandTimeout = 60
          ' The parameters are attached only after the text is built; the text refers to them by
          ' name, and their values are sent separately from the SQL string.
          lcmCommand.Parameters.AddRange(aspParams)

          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Dim loDataSet As New clsDsConfig
            ' Fill opens a closed connection and closes it again afterwards, but leaves an open
            ' one open; rows go into the data set's table named "Config", which must accept these
            ' three columns.
            ldaDataAdapter.Fill(loDataSet, "Config")

            Return loDataSet
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        ' This clause must stay ahead of Catch ex As Exception, because the first matching clause
        ' wins; it reports the abort and rethrows it unchanged instead of wrapping it.
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        ' Any other failure, whether an SQL error, a timeout or the '@' check above, is reported
        ' and rethrown as an ApplicationException whose message names the method and table and
        ' which keeps the original as InnerException.
        Throw New ApplicationException("clsDbConfig.GetRecord: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  '''<summary>Return data for a the first record matching the specified criteria</summary>
  Friend Shared Function GetRecordLike(
      ByVal scConnection As SqlConnection,
      ByVal ParamArray aspParams() As SqlParameter) _
    As clsDsConfig
    Using loTrace As New modPerformance.TraceObject
      Try
        'replace default SELECT statement (e.g. SELECT * FROM tbl) with a WHERE clause using the parameters:
        Dim lstrSQL As String
        Dim llstCriteria As New List(Of String)

        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

        For Each lspParam As SqlParameter In aspParams
          If Not lspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
          ' A String value produces a LIKE test, so the caller supplies any wildcards: "Mail%"
          ' matches every key that starts with "Mail", and a value without wildcards behaves much
          ' like '='. Any other value, including Nothing or DBNull, takes the '=' branch.
          If TypeOf lspParam.Value Is String Then
            llstCriteria.Add("[" & lspParam.ParameterName.Trim({"@"c}) & "] LIKE " & lspParam.ParameterName)
          Else
            llstCriteria.Add("[" & lspParam.ParameterName.Trim({"@"c}) & "] = " & lspParam.ParameterName)
          End If
        Next

        If llstCriteria.Count > 0 Then lstrSQL &= " WHERE " & Join(llstCriteria.ToArray, " AND ")

        ' As in GetRecord, no transaction is attached, so this overload is for a connection with
        ' no pending transaction.
        Using lcmCommand As New SqlCommand(lstrSQL, scConnection)
          lcmCommand.CommandTimeout = 60
          lcmCommand.Parameters.AddRange(aspParams)

          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Dim loDataSet As New clsDsConfig
            ' The same Fill rules apply as in GetRecord: the connection state is restored, and the
            ' rows land in the data set's "Config" table.
            ldaDataAdapter.Fill(loDataSet, "Config")

            Return loDataSet
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetRecord: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  '''<summary>Return data for a the first record matching the specified criteria</summary>
  Friend Shared Function GetDataRow(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction) _
    As clsDbConfig.clsDrConfig
    Using loTrace As New modPerformance.TraceObject

      ' Stays Nothing unless the query returns a row, so callers must test for Nothing; an empty
      ' Config table raises no exception.
      Dim loDataRow As clsDbConfig.clsDrConfig = Nothing

      Try

        ' With neither WHERE nor ORDER BY, the row returned is whichever one SQL Server yields
        ' first; the code does not pick a particular row.
        Dim lstrSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

        ' Passing stTransaction makes the read part of the caller's transaction, so it sees that
        ' transaction's own uncommitted changes; the transaction must belong to scConnection.
        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60
          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Using loDataTable As New clsDbConfig.clsDtConfig
              ldaDataAdapter.Fill(loDataTable)
              ' Only the first row is kept; any further rows are still read from the server but
              ' dropped.
              If loDataTable.Rows.Count > 0 Then loDataRow = loDataTable.Rows(0)
            End Using
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataRow: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try

      ' The Return comes after the Try, so the empty case and the found case leave through the
      ' same line, and the trace is disposed right after.
      Return loDataRow
    End Using
  End Function

  '''<summary>Return data for a the first record matching the specified criteria</summary>
  Friend Shared Function GetDataRow(
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction,
      ByVal ParamArray aspParams() As SqlParameter) _
    As clsDbConfig.clsDrConfig
    Using loTrace As New modPerformance.TraceObject

      Dim loDataRow As clsDbConfig.clsDrConfig = Nothing

      Try
        'replace default SELECT statement (e.g. SELECT * FROM tbl) with a WHERE clause using the parameters:
        Dim lstrSQL As String
        Dim llstCriteria As New List(Of String)

        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

        ' The tests are built as in GetRecord; the criteria need not include the key, so several
        ' rows can match.
        For Each lspParam As SqlParameter In aspParams
          If Not lspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
          llstCriteria.Add("[" & lspParam.ParameterName.Trim({"@"c}) & "] = " & lspParam.ParameterName)
        Next

        If llstCriteria.Count > 0 Then lstrSQL &= " WHERE " & Join(llstCriteria.ToArray, " AND ")

        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60
          lcmCommand.Parameters.AddRange(aspParams)

          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Using loDataTable As New clsDbConfig.clsDtConfig
              ldaDataAdapter.Fill(loDataTable)
              ' When several rows match, only the first in server order is returned; with no match
              ' the result stays Nothing.
              If loDataTable.Rows.Count > 0 Then loDataRow = loDataTable.Rows(0)
            End Using
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataRow: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try

      Return loDataRow
    End Using
  End Function

  '''<summary>Return data for a the first record matching the specified criteria</summary>
  Friend Shared Function GetDataRowLike(
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction,
      ByVal ParamArray aspParams() As SqlParameter) _
    As clsDbConfig.clsDrConfig
    Using loTrace As New modPerformance.TraceObject

      Dim loDataRow As clsDbConfig.clsDrConfig = Nothing

      Try
        'replace default SELECT statement (e.g. SELECT * FROM tbl) with a WHERE clause using the parameters:
        Dim lstrSQL As String
        Dim llstCriteria As New List(Of String)

        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

        ' The same LIKE-or-'=' choice as GetRecordLike is made here, per parameter, based on the
        ' runtime type of its Value.
        For Each lspParam As SqlParameter In aspParams
          If Not lspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
          If TypeOf lspParam.Value Is String Then
            llstCriteria.Add("[" & lspParam.ParameterName.Trim({"@"c}) & "] LIKE " & lspParam.ParameterName)
          Else
            llstCriteria.Add("[" & lspParam.ParameterName.Trim({"@"c}) & "] = " & lspParam.ParameterName)
          End If
        Next

        If llstCriteria.Count > 0 Then lstrSQL &= " WHERE " & Join(llstCriteria.ToArray, " AND ")

        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60
          lcmCommand.Parameters.AddRange(aspParams)

          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Using loDataTable As New clsDbConfig.clsDtConfig
              ldaDataAdapter.Fill(loDataTable)
              ' A broad pattern such as "%" matches every row, so this returns an arbitrary first
              ' row rather than a specific one.
              If loDataTable.Rows.Count > 0 Then loDataRow = loDataTable.Rows(0)
            End Using
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataRow: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try

      Return loDataRow
    End Using
  End Function

  '''<summary>Return data for a the first record matching the specified criteria</summary>
  Friend Shared Function GetDataRow(
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction,
      ByVal strfldConfigKey As String) _
    As clsDbConfig.clsDrConfig
    Using loTrace As New modPerformance.TraceObject

      Dim loDataRow As clsDbConfig.clsDrConfig = Nothing

      Try
        'replace default SELECT statement (e.g. SELECT * FROM tbl) with a WHERE clause using the parameters:
        Dim lstrSQL As String

        ' The WHERE clause is fixed, so only the key column is tested, and only by exact '='
        ' comparison.
        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"

        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60
          ' AddWithValue sends a String as nvarchar; a Nothing key leaves the parameter without a
          ' value, the command then fails, and the caller gets the wrapped ApplicationException.
          lcmCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Using loDataTable As New clsDbConfig.clsDtConfig
              ldaDataAdapter.Fill(loDataTable)
              ' With no row holding this key, the method returns Nothing.
              If loDataTable.Rows.Count > 0 Then loDataRow = loDataTable.Rows(0)
            End Using
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataRow: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try

      Return loDataRow
    End Using
  End Function

  '''<summary>Returns reference to a table of data matching the specified criteria</summary>
  Friend Shared Function GetDataTable(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction) _
    As clsDbConfig.clsDtConfig
    Using loTrace As New modPerformance.TraceObject
      Try
        Dim lstrSQL As String

        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60
          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            ' The table is created here and handed to the caller, who then owns it; unlike in
            ' GetDataRow it is not in a Using block, so it is not disposed here.
            Dim loDataTable As New clsDbConfig.clsDtConfig
            ' Filling a DataTable directly needs no table name; the single result set goes
            ' straight into it.
            ldaDataAdapter.Fill(loDataTable)

            Return loDataTable
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  '''<summary>Returns reference to a table of data matching the specified criteria</summary>
  Friend Shared Function GetDataTableSort(
      ByVal strOrderBy As String,
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction) _
    As clsDbConfig.clsDtConfig
    Using loTrace As New modPerformance.TraceObject
      Try
        ' An empty or Nothing strOrderBy is replaced by (SELECT NULL), a constant that SQL Server
        ' accepts, so the ORDER BY clause is never empty and the statement still parses.
        Dim lstrSQL As String

        ' strOrderBy is appended as written and must be an ORDER BY list such as
        ' "[fldConfigKey] DESC".
        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60
          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Dim loDataTable As New clsDbConfig.clsDtConfig
            ' Rows arrive in the order that strOrderBy produces; with (SELECT NULL) no order is
            ' imposed.
            ldaDataAdapter.Fill(loDataTable)

            Return loDataTable
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  '''<summary>Returns reference to a table of data matching the specified criteria</summary>
  Friend Shared Function GetDataTable(
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction,
      ByVal ParamArray aspParams() As SqlParameter) _
    As clsDbConfig.clsDtConfig
    Using loTrace As New modPerformance.TraceObject
      Try
        'replace default SELECT statement (e.g. SELECT * FROM tbl) with a WHERE clause using the parameters:
        Dim lstrSQL As String
        Dim llstCriteria As New List(Of String)

        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

        For Each lspParam As SqlParameter In aspParams
          If Not lspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
          llstCriteria.Add("[" & lspParam.ParameterName.Trim({"@"c}) & "] = " & lspParam.ParameterName)
        Next

        ' When aspParams is empty, no WHERE is added and this overload returns the whole table,
        ' like the two-argument GetDataTable.
        If llstCriteria.Count > 0 Then lstrSQL &= " WHERE " & Join(llstCriteria.ToArray, " AND ")

        ' The transaction is attached to the command, so the read joins the caller's transaction
        ' on scConnection.
        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60
          lcmCommand.Parameters.AddRange(aspParams)

          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Dim loDataTable As New clsDbConfig.clsDtConfig
            ldaDataAdapter.Fill(loDataTable)

            Return loDataTable
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  '''<summary>Returns reference to a table of data matching the specified criteria</summary>
  Friend Shared Function GetDataTableSort(
      ByVal strOrderBy As String,
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction,
      ByVal ParamArray aspParams() As SqlParameter) _
    As clsDbConfig.clsDtConfig
    Using loTrace As New modPerformance.TraceObject
      Try
        'replace default SELECT statement (e.g. SELECT * FROM tbl) with a WHERE clause using the parameters:
        Dim lstrSQL As String
        Dim llstCriteria As New List(Of String)

        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

        For Each lspParam As SqlParameter In aspParams
          If Not lspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
          llstCriteria.Add("[" & lspParam.ParameterName.Trim({"@"c}) & "] = " & lspParam.ParameterName)
        Next

        If llstCriteria.Count > 0 Then lstrSQL &= " WHERE " & Join(llstCriteria.ToArray, " AND ")

        ' With @fldConfigValue and an empty strOrderBy, the statement ends "WHERE [fldConfigValue]
        ' = @fldConfigValue ORDER BY (SELECT NULL)"; with "[fldConfigKey] DESC" it ends "ORDER BY
        ' [fldConfigKey] DESC".
        lstrSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60
          ' The parameters are added once the full statement, including ORDER BY, is built;
          ' strOrderBy itself is text, not a parameter.
          lcmCommand.Parameters.AddRange(aspParams)

          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Dim loDataTable As New clsDbConfig.clsDtConfig
            ldaDataAdapter.Fill(loDataTable)

            Return loDataTable
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  '''<summary>Returns reference to a table of data matching the specified criteria</summary>
  Friend Shared Function GetDataTableLike(
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction,
      ByVal ParamArray aspParams() As SqlParameter) _
    As clsDbConfig.clsDtConfig
    Using loTrace As New modPerformance.TraceObject
      Try
        'replace default SELECT statement (e.g. SELECT * FROM tbl) with a WHERE clause using the parameters:
        Dim lstrSQL As String
        Dim llstCriteria As New List(Of String)

        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

        For Each lspParam As SqlParameter In aspParams
          If Not lspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
          If TypeOf lspParam.Value Is String Then
            llstCriteria.Add("[" & lspParam.ParameterName.Trim({"@"c}) & "] LIKE " & lspParam.ParameterName)
          Else
            llstCriteria.Add("[" & lspParam.ParameterName.Trim({"@"c}) & "] = " & lspParam.ParameterName)
          End If
        Next

        ' With @fldConfigKey = "Mail%" and an integer @fldConfigValue = 1, the clause reads "WHERE
        ' [fldConfigKey] LIKE @fldConfigKey AND [fldConfigValue] = @fldConfigValue".
        If llstCriteria.Count > 0 Then lstrSQL &= " WHERE " & Join(llstCriteria.ToArray, " AND ")

        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60
          ' Each criterion refers to its own parameter by name, so every parameter in the array
          ' must appear in the text, which the loop above ensures.
          lcmCommand.Parameters.AddRange(aspParams)

          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Dim loDataTable As New clsDbConfig.clsDtConfig
            ldaDataAdapter.Fill(loDataTable)

            Return loDataTable
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  '''<summary>Returns reference to a table of data matching the specified criteria</summary>
  Friend Shared Function GetDataTableLikeSort(
      ByVal strOrderBy As String,
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction,
      ByVal ParamArray aspParams() As SqlParameter) _
    As clsDbConfig.clsDtConfig
    Using loTrace As New modPerformance.TraceObject
      Try
        'replace default SELECT statement (e.g. SELECT * FROM tbl) with a WHERE clause using the parameters:
        Dim lstrSQL As String
        Dim llstCriteria As New List(Of String)

        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

        For Each lspParam As SqlParameter In aspParams
          If Not lspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
          ' Strings become LIKE patterns and other values become '=' tests, as in
          ' GetDataTableLike; the ORDER BY is then appended after them.
          If TypeOf lspParam.Value Is String Then
            llstCriteria.Add("[" & lspParam.ParameterName.Trim({"@"c}) & "] LIKE " & lspParam.ParameterName)
          Else
            llstCriteria.Add("[" & lspParam.ParameterName.Trim({"@"c}) & "] = " & lspParam.ParameterName)
          End If
        Next

        If llstCriteria.Count > 0 Then lstrSQL &= " WHERE " & Join(llstCriteria.ToArray, " AND ")

        ' ORDER BY has to follow the WHERE clause, so it is appended only after the criteria.
        ' strOrderBy must be an ORDER BY list.
        lstrSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60
          lcmCommand.Parameters.AddRange(aspParams)

          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Dim loDataTable As New clsDbConfig.clsDtConfig
            ' The returned table keeps the rows in the requested order, and the caller owns it.
            ldaDataAdapter.Fill(loDataTable)

            Return loDataTable
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  '''<summary>Returns reference to a table of data matching the specified criteria</summary>
  Friend Shared Function GetDataTable(
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction,
      ByVal strfldConfigKey As String) _
    As clsDbConfig.clsDtConfig
    Using loTrace As New modPerformance.TraceObject
      Try
        'replace default SELECT statement (e.g. SELECT * FROM tbl) with a WHERE clause using the parameters:
        Dim lstrSQL As String

        ' A single exact-key test, with no ParamArray, so no '@' check is needed here.
        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"

        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60
          ' As in the single-key GetDataRow, a Nothing key leaves the parameter without a value
          ' and ends in the wrapped ApplicationException.
          lcmCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Dim loDataTable As New clsDbConfig.clsDtConfig
            ' Every row with this key is loaded, and an unknown key gives an empty table rather
            ' than Nothing.
            ldaDataAdapter.Fill(loDataTable)

            Return loDataTable
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  '''<summary>Returns reference to a table of data matching the specified criteria</summary>
  Friend Shared Function GetDataTableSort(
      ByVal strOrderBy As String,
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction,
      ByVal strfldConfigKey As String) _
    As clsDbConfig.clsDtConfig
    Using loTrace As New modPerformance.TraceObject
      Try
        'replace default SELECT statement (e.g. SELECT * FROM tbl) with a WHERE clause using the parameters:
        Dim lstrSQL As String

        ' strOrderBy must be an ORDER BY list. It only orders rows that share this key.
        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        ' The key test and the ORDER BY are both in the text; only the key is passed as a
        ' parameter.
        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60
          ' A Nothing key fails in the same way as in the unsorted overload.
          lcmCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Dim loDataTable As New clsDbConfig.clsDtConfig
            ldaDataAdapter.Fill(loDataTable)

            Return loDataTable
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  '''<summary>Returns the requested data set</summary>
  Friend Shared Function GetDataSet(
      ByVal scConnection As SqlConnection,
      ByVal stTransaction As SqlTransaction) _
    As clsDsConfig
    Using loTrace As New modPerformance.TraceObject
      Try
        Dim lstrSQL As String

        ' There is no WHERE or ORDER BY, so the whole Config table is read in server order.
        lstrSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

        Using lcmCommand As New SqlCommand(lstrSQL, scConnection, stTransaction)
          lcmCommand.CommandTimeout = 60

          Using ldaDataAdapter As New SqlDataAdapter(lcmCommand)
            Dim loDataSet As New clsDsConfig
            ' The table name "Config" tells Fill which table of the typed data set receives the
            ' rows; the data set is returned to the caller, who owns it.
            ldaDataAdapter.Fill(loDataSet, "Config")

            Return loDataSet
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        loTrace.Exception(ex)
        Throw
      Catch ex As Exception
        loTrace.Exception(ex)
        Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)
      End Try
    End Using
  End Function

End Class
