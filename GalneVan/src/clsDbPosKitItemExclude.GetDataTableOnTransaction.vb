' Reads rows of the PosKitItemExclude table into a typed data set, a typed data table or a single
' typed data row. Every function builds the same six-column SELECT, adds a WHERE clause built from
' the names of the caller's SqlParameter objects where it takes them, adds an ORDER BY for the
' Sort variants, and then fills the result through a SqlDataAdapter. The Like variants compare
' string-valued parameters with LIKE instead of equals. Overloads that take a SqlTransaction
' enlist the command in it, while GetRecord and GetRecordLike run without one. Failures are passed
' to a TraceObject and rethrown wrapped in an ApplicationException, except thread aborts, which
' are rethrown as they are.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosKitItemExclude

#Region " SELECT Commands "

  ''' <summary>Gets a PosKitItemExclude data set.</summary>
  ''' <param name="scConnection">The SQL connection to the database.</param>
  ''' <param name="aspParams">SQL parameters for looking up records to retrieve.</param>
  Friend Shared Function GetRecord(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
    ' The TraceObject lives for the whole call, Return included, and its Exception method sees
    ' every failure before it leaves the function.
    Using TraceInfo As New TraceObject
      ' This is assigned only inside the Try, so it is returned only on a path where Fill
      ' completed without throwing.
      Dim dsPosKitItemExclude As clsDsPosKitItemExclude
      Try
        Dim strSQL As String
        Dim lstWhere As New List(Of String)
        ' Build SQL
        strSQL = "SELECT " &
            "[PosKitItemExcludeID], " &
            "[PosKitItemID], " &
            "[ProductCode], " &
            "[PosKitItemExcludeIsActive], " &
            "[PosKitItemExcludeCreated], " &
            "[PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"
        ' Each parameter name becomes a column name, so callers must name parameters after real
        ' columns of PosKitItemExclude, such as @ProductCode or @PosKitItemID, or the server
        ' rejects the query.
        For Each prmNext As SqlParameter In aspParams
          ' Parameter names are checked before any SQL runs, so a name without the leading @ fails
          ' fast here instead of producing an invalid column reference.
          If Not prmNext.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmNext.ParameterName)
          End If
          ' The column name is the parameter name with '@' characters trimmed from both ends and
          ' any ']' doubled, then wrapped in brackets. For example, @ProductCode becomes
          ' "[ProductCode] = @ProductCode", and a name containing Product]Code becomes
          ' [Product]]Code], which keeps the name inside one bracketed identifier.
          lstWhere.Add("[" & prmNext.ParameterName.Trim(CType("@", Char())).Replace("]", "]]") & "] = " & prmNext.ParameterName)
        Next
        ' With no parameters there is no WHERE clause and the query returns every row. With
        ' @PosKitItemID and @ProductCode it ends with "WHERE [PosKitItemID] = @PosKitItemID AND
        ' [ProductCode] = @ProductCode", so every filter must match.
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
        End If
        ' Create command
        Using cmdSelect As New SqlCommand(strSQL, scConnection)
          ' Sixty seconds replaces the SqlCommand default of thirty. A query still running after
          ' that raises a SqlException, which the general catch below wraps.
          cmdSelect.CommandTimeout = 60
          ' The caller's own parameter objects are added, not copies. SqlClient lets a
          ' SqlParameter belong to only one SqlParameterCollection, so reusing the same instances
          ' in a later call can throw instead of running the query.
          cmdSelect.Parameters.AddRange(aspParams)
          Using daSelect As New SqlDataAdapter(cmdSelect)
            dsPosKitItemExclude = New clsDsPosKitItemExclude
            ' If the connection is closed, Fill opens it and closes it again afterwards. The rows
            ' go into the data set's table named PosKitItemExclude, which Fill creates if the data
            ' set does not already have it.
            daSelect.Fill(dsPosKitItemExclude, "PosKitItemExclude")
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        ' A ThreadAbortException gets its own catch, so it is traced and then rethrown unchanged
        ' rather than being wrapped by the general handler below.
        TraceInfo.Exception(ex)
        Throw
      Catch ex As Exception
        TraceInfo.Exception(ex)
        ' The original exception is kept as InnerException, and its message is appended, so
        ' callers see both the table name and the underlying SqlClient error.
        Throw New ApplicationException("clsDbPosKitItemExclude.GetRecord: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try
      ' This is reached only when Fill succeeded, because every catch branch above ends in a
      ' throw.
      Return dsPosKitItemExclude
    End Using
  End Function

  ''' <summary>Gets a PosKitItemExclude data set using LIKE instead of equals for all string parameters.</summary>
  ''' <param name="scConnection">The SQL connection to the database.</param>
  ''' <param name="aspParams">SQL parameters for looking up records to retrieve.</param>
  Friend Shared Function GetRecordLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
    ' This matches GetRecord except for how string-valued parameters are compared. It also takes
    ' no transaction, so it is used on a connection with no pending local transaction.
    Using TraceInfo As New TraceObject
      Dim dsPosKitItemExclude As clsDsPosKitItemExclude
      Try
        Dim strSQL As String
        Dim lstWhere As New List(Of String)
        ' Build SQL
        strSQL = "SELECT " &
            "[PosKitItemExcludeID], " &
            "[PosKitItemID], " &
            "[ProductCode], " &
            "[PosKitItemExcludeIsActive], " &
            "[PosKitItemExcludeCreated], " &
            "[PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"
        For Each prmNext As SqlParameter In aspParams
          If Not prmNext.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmNext.ParameterName)
          End If
          ' The choice depends on the runtime type of Value, not on SqlDbType. A parameter typed
          ' NVarChar but holding DBNull or Nothing is not a String, so it still gets "=".
          If TypeOf prmNext.Value Is String Then
            ' LIKE uses the wildcards in the caller's value. For example, a @ProductCode value of
            ' "AB%" matches every code that starts with AB, while a value with no wildcard matches
            ' much as equals would.
            lstWhere.Add("[" & prmNext.ParameterName.Trim(CType("@", Char())).Replace("]", "]]") & "] LIKE " & prmNext.ParameterName)
          Else
            ' Guids, booleans, dates and other non-string values keep exact equality, so only text
            ' columns can be pattern-matched.
            lstWhere.Add("[" & prmNext.ParameterName.Trim(CType("@", Char())).Replace("]", "]]") & "] = " & prmNext.ParameterName)
          End If
        Next
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
        End If
        ' Create command
        Using cmdSelect As New SqlCommand(strSQL, scConnection)
          cmdSelect.CommandTimeout = 60
          cmdSelect.Parameters.AddRange(aspParams)
          Using daSelect As New SqlDataAdapter(cmdSelect)
            dsPosKitItemExclude = New clsDsPosKitItemExclude
            daSelect.Fill(dsPosKitItemExclude, "PosKitItemExclude")
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        TraceInfo.Exception(ex)
        Throw
      Catch ex As Exception
        TraceInfo.Exception(ex)
        ' Failures here carry the same GetRecord prefix as the equality version, so the message
        ' alone does not tell the two apart.
        Throw New ApplicationException("clsDbPosKitItemExclude.GetRecord: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try
      Return dsPosKitItemExclude
    End Using
  End Function

#End Region

#Region " SELECT DataRow "

  ''' <summary>Gets an PosKitItemExclude data row.</summary>
  ''' <param name="scConnection">The SQL connection to the database.</param>
  ''' <param name="stTransaction">The SQL transaction to use.</param>
  Friend Shared Function GetDataRow(scConnection As SqlConnection,
  stTransaction As SqlTransaction) As clsDbPosKitItemExclude.clsDrPosKitItemExclude
    Using TraceInfo As New TraceObject
      ' This starts as Nothing and stays Nothing when the query returns no rows, which is how
      ' callers detect that nothing was found.
      Dim drPosKitItemExclude As clsDbPosKitItemExclude.clsDrPosKitItemExclude = Nothing
      Try
        Dim strSQL As String
        ' Build SQL
        strSQL = "SELECT " &
            "[PosKitItemExcludeID], " &
            "[PosKitItemID], " &
            "[ProductCode], " &
            "[PosKitItemExcludeIsActive], " &
            "[PosKitItemExcludeCreated], " &
            "[PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"
        ' Create command
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
          ' This overload has no WHERE and no ORDER BY, so it reads the whole table to return one
          ' row, and which row comes first is up to the server.
          cmdSelect.CommandTimeout = 60
          Using daSelect As New SqlDataAdapter(cmdSelect)
            Using dtPosKitItemExclude As New clsDtPosKitItemExclude
              daSelect.Fill(dtPosKitItemExclude)
              ' Only the first filled row is returned and any others are dropped. The cast relies
              ' on clsDtPosKitItemExclude producing rows of type clsDrPosKitItemExclude.
              If dtPosKitItemExclude.Rows.Count > 0 Then drPosKitItemExclude = CType(dtPosKitItemExclude.Rows(0), clsDbPosKitItemExclude.clsDrPosKitItemExclude)
            End Using
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        TraceInfo.Exception(ex)
        Throw
      Catch ex As Exception
        TraceInfo.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItemExclude.GetDataRow: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try
      Return drPosKitItemExclude
    End Using
  End Function

  ''' <summary>Gets an PosKitItemExclude data row.</summary>
  ''' <param name="scConnection">The SQL connection to the database.</param>
  ''' <param name="stTransaction">The SQL transaction to use.</param>
  ''' <param name="aspParams">SQL parameters for looking up records to retrieve.</param>
  Friend Shared Function GetDataRow(scConnection As SqlConnection,
  stTransaction As SqlTransaction,
  ParamArray aspParams() As SqlParameter) As clsDbPosKitItemExclude.clsDrPosKitItemExclude
    Using TraceInfo As New TraceObject
      ' Filters are built exactly as in GetRecord, but the command is enlisted in stTransaction,
      ' so it can read rows that this transaction has written but not yet committed.
      Dim drPosKitItemExclude As clsDbPosKitItemExclude.clsDrPosKitItemExclude = Nothing
      Try
        Dim strSQL As String
        Dim lstWhere As New List(Of String)
        ' Build SQL
        strSQL = "SELECT " &
            "[PosKitItemExcludeID], " &
            "[PosKitItemID], " &
            "[ProductCode], " &
            "[PosKitItemExcludeIsActive], " &
            "[PosKitItemExcludeCreated], " &
            "[PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"
        For Each prmNext As SqlParameter In aspParams
          If Not prmNext.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmNext.ParameterName)
          End If
          ' Same column-from-parameter-name rule as GetRecord: a name such as @PosKitItemExcludeID
          ' becomes "[PosKitItemExcludeID] = @PosKitItemExcludeID".
          lstWhere.Add("[" & prmNext.ParameterName.Trim(CType("@", Char())).Replace("]", "]]") & "] = " & prmNext.ParameterName)
        Next
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
        End If
        ' Create command
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdSelect.CommandTimeout = 60
          cmdSelect.Parameters.AddRange(aspParams)
          Using daSelect As New SqlDataAdapter(cmdSelect)
            Using dtPosKitItemExclude As New clsDtPosKitItemExclude
              daSelect.Fill(dtPosKitItemExclude)
              ' If the filters match more than one row, only the first one returned is kept, and
              ' without ORDER BY that choice is not fixed.
              If dtPosKitItemExclude.Rows.Count > 0 Then drPosKitItemExclude = CType(dtPosKitItemExclude.Rows(0), clsDbPosKitItemExclude.clsDrPosKitItemExclude)
            End Using
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        TraceInfo.Exception(ex)
        Throw
      Catch ex As Exception
        TraceInfo.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItemExclude.GetDataRow: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try
      Return drPosKitItemExclude
    End Using
  End Function

  ''' <summary>Gets an PosKitItemExclude data row using LIKE instead of equals for all string parameters.</summary>
  ''' <param name="scConnection">The SQL connection to the database.</param>
  ''' <param name="stTransaction">The SQL transaction to use.</param>
  ''' <param name="aspParams">SQL parameters for looking up records to retrieve.</param>
  Friend Shared Function GetDataRowLike(scConnection As SqlConnection,
  stTransaction As SqlTransaction,
  ParamArray aspParams() As SqlParameter) As clsDbPosKitItemExclude.clsDrPosKitItemExclude
    Using TraceInfo As New TraceObject
      ' This returns the first row whose string columns match the caller's LIKE patterns and whose
      ' other columns are equal, or Nothing if no row matches.
      Dim drPosKitItemExclude As clsDbPosKitItemExclude.clsDrPosKitItemExclude = Nothing
      Try
        Dim strSQL As String
        Dim lstWhere As New List(Of String)
        ' Build SQL
        strSQL = "SELECT " &
            "[PosKitItemExcludeID], " &
            "[PosKitItemID], " &
            "[ProductCode], " &
            "[PosKitItemExcludeIsActive], " &
            "[PosKitItemExcludeCreated], " &
            "[PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"
        For Each prmNext As SqlParameter In aspParams
          If Not prmNext.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmNext.ParameterName)
          End If
          ' As in GetRecordLike, only values whose runtime type is String switch to LIKE.
          If TypeOf prmNext.Value Is String Then
            lstWhere.Add("[" & prmNext.ParameterName.Trim(CType("@", Char())).Replace("]", "]]") & "] LIKE " & prmNext.ParameterName)
          Else
            lstWhere.Add("[" & prmNext.ParameterName.Trim(CType("@", Char())).Replace("]", "]]") & "] = " & prmNext.ParameterName)
          End If
        Next
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
        End If
        ' Create command
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdSelect.CommandTimeout = 60
          cmdSelect.Parameters.AddRange(aspParams)
          Using daSelect As New SqlDataAdapter(cmdSelect)
            Using dtPosKitItemExclude As New clsDtPosKitItemExclude
              daSelect.Fill(dtPosKitItemExclude)
              ' A broad pattern such as "%" can match many rows, but only the first one is kept.
              If dtPosKitItemExclude.Rows.Count > 0 Then drPosKitItemExclude = CType(dtPosKitItemExclude.Rows(0), clsDbPosKitItemExclude.clsDrPosKitItemExclude)
            End Using
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        TraceInfo.Exception(ex)
        Throw
      Catch ex As Exception
        TraceInfo.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItemExclude.GetDataRow: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try
      Return drPosKitItemExclude
    End Using
  End Function

  ''' <summary>Gets an PosKitItemExclude data row.</summary>
  ''' <param name="scConnection">The SQL connection to the database.</param>
  ''' <param name="stTransaction">The SQL transaction to use.</param>
  ''' <param name="guidPosKitItemExcludeID">The data row ID to retrieve.</param>
  Friend Shared Function GetDataRow(scConnection As SqlConnection,
  stTransaction As SqlTransaction,
  guidPosKitItemExcludeID As Guid) As clsDbPosKitItemExclude.clsDrPosKitItemExclude
    Using TraceInfo As New TraceObject
      ' This is the primary-key lookup. The Guid is bound as a parameter, never concatenated into
      ' the SQL text.
      Dim drPosKitItemExclude As clsDbPosKitItemExclude.clsDrPosKitItemExclude = Nothing
      Try
        Dim strSQL As String
        ' Build SQL
        strSQL = "SELECT " &
            "[PosKitItemExcludeID], " &
            "[PosKitItemID], " &
            "[ProductCode], " &
            "[PosKitItemExcludeIsActive], " &
            "[PosKitItemExcludeCreated], " &
            "[PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude] " &
          "WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"
        ' Create command
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdSelect.CommandTimeout = 60
          ' AddWithValue infers the SqlDbType from the value, and a Guid maps to uniqueidentifier,
          ' which lets it compare directly with the ID column.
          cmdSelect.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)
          ' Create adapter and DataTable
          Using daSelect As New SqlDataAdapter(cmdSelect)
            Using dtPosKitItemExclude As New clsDtPosKitItemExclude
              daSelect.Fill(dtPosKitItemExclude)
              ' An ID that matches no row leaves the result as Nothing instead of throwing.
              If dtPosKitItemExclude.Rows.Count > 0 Then drPosKitItemExclude = CType(dtPosKitItemExclude.Rows(0), clsDbPosKitItemExclude.clsDrPosKitItemExclude)
            End Using
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        TraceInfo.Exception(ex)
        Throw
      Catch ex As Exception
        TraceInfo.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItemExclude.GetDataRow: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try
      Return drPosKitItemExclude
    End Using
  End Function

#End Region

#Region " SELECT DataTable "

  ''' <summary>Gets an PosKitItemExclude data table.</summary>
  ''' <param name="scConnection">The SQL connection to the database.</param>
  ''' <param name="stTransaction">The SQL transaction to use.</param>
  Friend Shared Function GetDataTable(scConnection As SqlConnection,
  stTransaction As SqlTransaction) As clsDbPosKitItemExclude.clsDtPosKitItemExclude
    Using TraceInfo As New TraceObject
      ' Unlike the GetDataRow overloads, these functions return the filled table itself, so the
      ' caller takes ownership of it and of every row in it.
      Dim dtPosKitItemExclude As clsDbPosKitItemExclude.clsDtPosKitItemExclude
      Try
        Dim strSQL As String
        ' Build SQL
        strSQL = "SELECT " &
            "[PosKitItemExcludeID], " &
            "[PosKitItemID], " &
            "[ProductCode], " &
            "[PosKitItemExcludeIsActive], " &
            "[PosKitItemExcludeCreated], " &
            "[PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"
        ' Create command
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
          ' This reads the whole table with no filter and no ordering, inside the given
          ' transaction.
          cmdSelect.CommandTimeout = 60
          Using daSelect As New SqlDataAdapter(cmdSelect)
            dtPosKitItemExclude = New clsDtPosKitItemExclude
            ' An empty table is returned, not Nothing, when the table has no rows.
            daSelect.Fill(dtPosKitItemExclude)
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        TraceInfo.Exception(ex)
        Throw
      Catch ex As Exception
        TraceInfo.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try
      Return dtPosKitItemExclude
    End Using
  End Function

  ''' <summary>Gets an PosKitItemExclude data table sorted in specified order.</summary>
  ''' <param name="strOrderBy">The ORDER BY clause.</param>
  ''' <param name="scConnection">The SQL connection to the database.</param>
  ''' <param name="stTransaction">The SQL transaction to use.</param>
  Friend Shared Function GetDataTableSort(strOrderBy As String,
  scConnection As SqlConnection,
  stTransaction As SqlTransaction) As clsDbPosKitItemExclude.clsDtPosKitItemExclude
    Using TraceInfo As New TraceObject
      ' The ORDER BY text is checked against g_strOrderByListPattern before the SQL is built, so
      ' an invalid clause throws before any connection work.
      Dim dtPosKitItemExclude As clsDbPosKitItemExclude.clsDtPosKitItemExclude
      Try
        Dim strSQL As String
        ' Only letters, digits, underscore, whitespace, square brackets, commas and dots pass.
        ' "[ProductCode] DESC, PosKitItemExcludeCreated" is accepted, but anything containing a
        ' quote, semicolon, parenthesis or hyphen is rejected before the query runs. The clause is
        ' concatenated straight into the SQL text, so this pattern is all that limits its content.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
          ' This ApplicationException is thrown inside the Try, so the general catch below wraps
          ' it again with the GetDataTable prefix.
          Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' Build SQL
        strSQL = "SELECT " &
            "[PosKitItemExcludeID], " &
            "[PosKitItemID], " &
            "[ProductCode], " &
            "[PosKitItemExcludeIsActive], " &
            "[PosKitItemExcludeCreated], " &
            "[PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude] " &
          "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        ' Create command
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
          ' With strOrderBy set to Nothing the pattern check is skipped, and the SQL ends in
          ' "ORDER BY (SELECT NULL)". That keeps the ORDER BY syntax valid without sorting on any
          ' column.
          cmdSelect.CommandTimeout = 60
          Using daSelect As New SqlDataAdapter(cmdSelect)
            dtPosKitItemExclude = New clsDtPosKitItemExclude
            ' Rows arrive in the order given by the clause above, and Fill appends them to the new
            ' table in that order.
            daSelect.Fill(dtPosKitItemExclude)
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        TraceInfo.Exception(ex)
        Throw
      Catch ex As Exception
        TraceInfo.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try
      Return dtPosKitItemExclude
    End Using
  End Function

  ''' <summary>Gets an PosKitItemExclude data table.</summary>
  ''' <param name="scConnection">The SQL connection to the database.</param>
  ''' <param name="stTransaction">The SQL transaction to use.</param>
  ''' <param name="aspParams">SQL parameters for looking up records to retrieve.</param>
  Friend Shared Function GetDataTable(scConnection As SqlConnection,
  stTransaction As SqlTransaction,
  ParamArray aspParams() As SqlParameter) As clsDbPosKitItemExclude.clsDtPosKitItemExclude
    Using TraceInfo As New TraceObject
      Dim dtPosKitItemExclude As clsDbPosKitItemExclude.clsDtPosKitItemExclude
      Try
        Dim strSQL As String
        ' This combines the filtered WHERE of the parameter overload with no ORDER BY, so the row
        ' order is up to the server.
        Dim lstWhere As New List(Of String)
        ' Build SQL
        strSQL = "SELECT " &
            "[PosKitItemExcludeID], " &
            "[PosKitItemID], " &
            "[ProductCode], " &
            "[PosKitItemExcludeIsActive], " &
            "[PosKitItemExcludeCreated], " &
            "[PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"
        For Each prmNext As SqlParameter In aspParams
          If Not prmNext.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmNext.ParameterName)
          End If
          ' Every filter is an equality here, whatever the parameter's value type.
          lstWhere.Add("[" & prmNext.ParameterName.Trim(CType("@", Char())).Replace("]", "]]") & "] = " & prmNext.ParameterName)
        Next
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
        End If
        ' Create command
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdSelect.CommandTimeout = 60
          ' As elsewhere, the same parameter objects named in the WHERE clause are added, so each
          ' @name in the SQL text has a matching value.
          cmdSelect.Parameters.AddRange(aspParams)
          Using daSelect As New SqlDataAdapter(cmdSelect)
            dtPosKitItemExclude = New clsDtPosKitItemExclude
            daSelect.Fill(dtPosKitItemExclude)
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        TraceInfo.Exception(ex)
        Throw
      Catch ex As Exception
        TraceInfo.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try
      Return dtPosKitItemExclude
    End Using
  End Function

  ''' <summary>Gets an PosKitItemExclude data table sorted in specified order.</summary>
  ''' <param name="strOrderBy">The ORDER BY clause.</param>
  ''' <param name="scConnection">The SQL connection to the database.</param>
  ''' <param name="stTransaction">The SQL transaction to use.</param>
  ''' <param name="aspParams">SQL parameters for looking up records to retrieve.</param>
  Friend Shared Function GetDataTableSort(strOrderBy As String,
  scConnection As SqlConnection,
  stTransaction As SqlTransaction,
  ParamArray aspParams() As SqlParameter) As clsDbPosKitItemExclude.clsDtPosKitItemExclude
    Using TraceInfo As New TraceObject
      Dim dtPosKitItemExclude As clsDbPosKitItemExclude.clsDtPosKitItemExclude
      Try
        Dim strSQL As String
        ' WHERE is built first and ORDER BY appended after it, which is the order SQL requires.
        ' Moving the ORDER BY step above the filter loop would produce invalid SQL.
        Dim lstWhere As New List(Of String)
        ' Build SQL
        strSQL = "SELECT " &
            "[PosKitItemExcludeID], " &
            "[PosKitItemID], " &
            "[ProductCode], " &
            "[PosKitItemExcludeIsActive], " &
            "[PosKitItemExcludeCreated], " &
            "[PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"
        For Each prmNext As SqlParameter In aspParams
          If Not prmNext.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmNext.ParameterName)
          End If
          ' Equality-only filters, exactly as in the unsorted GetDataTable overload.
          lstWhere.Add("[" & prmNext.ParameterName.Trim(CType("@", Char())).Replace("]", "]]") & "] = " & prmNext.ParameterName)
        Next
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
        End If
        ' Add order by clause
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
          ' The pattern check runs after the WHERE clause is built, so a bad parameter name is
          ' reported before a bad ORDER BY.
          Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' For example, with @PosKitItemID and strOrderBy "[ProductCode] DESC", the SQL ends "WHERE
        ' [PosKitItemID] = @PosKitItemID ORDER BY [ProductCode] DESC". An empty string still goes
        ' through the pattern check above, but if it passes it produces "ORDER BY (SELECT NULL)".
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        ' Create command
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdSelect.CommandTimeout = 60
          cmdSelect.Parameters.AddRange(aspParams)
          Using daSelect As New SqlDataAdapter(cmdSelect)
            dtPosKitItemExclude = New clsDtPosKitItemExclude
            ' The table is created only after the SQL and parameters are ready, so a validation
            ' failure never produces a partly built table.
            daSelect.Fill(dtPosKitItemExclude)
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        TraceInfo.Exception(ex)
        Throw
      Catch ex As Exception
        TraceInfo.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try
      Return dtPosKitItemExclude
    End Using
  End Function

  ''' <summary>Gets an PosKitItemExclude data table using LIKE instead of equals for all string parameters.</summary>
  ''' <param name="scConnection">The SQL connection to the database.</param>
  ''' <param name="stTransaction">The SQL transaction to use.</param>
  ''' <param name="aspParams">SQL parameters for looking up records to retrieve.</param>
  Friend Shared Function GetDataTableLike(scConnection As SqlConnection,
  stTransaction As SqlTransaction,
  ParamArray aspParams() As SqlParameter) As clsDbPosKitItemExclude.clsDtPosKitItemExclude
    Using TraceInfo As New TraceObject
      Dim dtPosKitItemExclude As clsDbPosKitItemExclude.clsDtPosKitItemExclude
      Try
        Dim strSQL As String
        ' This returns every row that matches the mixed LIKE and equality filters, not just the
        ' first one as GetDataRowLike does.
        Dim lstWhere As New List(Of String)
        ' Build SQL
        strSQL = "SELECT " &
            "[PosKitItemExcludeID], " &
            "[PosKitItemID], " &
            "[ProductCode], " &
            "[PosKitItemExcludeIsActive], " &
            "[PosKitItemExcludeCreated], " &
            "[PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"
        For Each prmNext As SqlParameter In aspParams
          If Not prmNext.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmNext.ParameterName)
          End If
          ' A String value yields LIKE, and any other value, DBNull included, yields "=".
          If TypeOf prmNext.Value Is String Then
            lstWhere.Add("[" & prmNext.ParameterName.Trim(CType("@", Char())).Replace("]", "]]") & "] LIKE " & prmNext.ParameterName)
          Else
            lstWhere.Add("[" & prmNext.ParameterName.Trim(CType("@", Char())).Replace("]", "]]") & "] = " & prmNext.ParameterName)
          End If
        Next
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
        End If
        ' Create command
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdSelect.CommandTimeout = 60
          cmdSelect.Parameters.AddRange(aspParams)
          Using daSelect As New SqlDataAdapter(cmdSelect)
            dtPosKitItemExclude = New clsDtPosKitItemExclude
            ' Zero matches give an empty table, not Nothing.
            daSelect.Fill(dtPosKitItemExclude)
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        TraceInfo.Exception(ex)
        Throw
      Catch ex As Exception
        TraceInfo.Exception(ex)
        Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try
      Return dtPosKitItemExclude
    End Using
  End Function

  ''' <summary>Gets an PosKitItemExclude data table sorted in specified order using LIKE instead of equals for all string parameters.</summary>
  ''' <param name="strOrderBy">The ORDER BY clause.</param>
  ''' <param name="scConnection">The SQL connection to the database.</param>
  ''' <param name="stTransaction">The SQL transaction to use.</param>
  ''' <param name="aspParams">SQL parameters for looking up records to retrieve.</param>
  Friend Shared Function GetDataTableLikeSort(strOrderBy As String,
  scConnection As SqlConnection,
  stTransaction As SqlTransaction,
  ParamArray aspParams() As SqlParameter) As clsDbPosKitItemExclude.clsDtPosKitItemExclude
    Using TraceInfo As New TraceObject
      Dim dtPosKitItemExclude As clsDbPosKitItemExclude.clsDtPosKitItemExclude
      Try
        Dim strSQL As String
        ' This combines the LIKE filtering of GetDataTableLike with the validated ORDER BY of
        ' GetDataTableSort, and it builds the clauses in the same order.
        Dim lstWhere As New List(Of String)
        ' Build SQL
        strSQL = "SELECT " &
            "[PosKitItemExcludeID], " &
            "[PosKitItemID], " &
            "[ProductCode], " &
            "[PosKitItemExcludeIsActive], " &
            "[PosKitItemExcludeCreated], " &
            "[PosKitItemExcludeModified] " &
          "FROM [PosKitItemExclude]"
        For Each prmNext As SqlParameter In aspParams
          If Not prmNext.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmNext.ParameterName)
          End If
          If TypeOf prmNext.Value Is String Then
            ' For example, @ProductCode "X%" together with a Guid @PosKitItemID produces "WHERE
            ' [ProductCode] LIKE @ProductCode AND [PosKitItemID] = @PosKitItemID".
            lstWhere.Add("[" & prmNext.ParameterName.Trim(CType("@", Char())).Replace("]", "]]") & "] LIKE " & prmNext.ParameterName)
          Else
            lstWhere.Add("[" & prmNext.ParameterName.Trim(CType("@", Char())).Replace("]", "]]") & "] = " & prmNext.ParameterName)
          End If
        Next
        If lstWhere.Count > 0 Then
          strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
        End If
        ' Add order by clause
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
          ' This is the same pattern check as the other Sort variants, so every accepted ORDER BY
          ' clause is limited by one shared pattern.
          Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' Nothing or an empty string selects "(SELECT NULL)", which keeps the statement valid
        ' without giving a defined order.
        strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        ' Create command
        Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdSelect.CommandTimeout = 60
          cmdSelect.Parameters.AddRange(aspParams)
          Using daSelect As New SqlDataAdapter(cmdSelect)
            dtPosKitItemExclude = New clsDtPosKitItemExclude
            daSelect.Fill(dtPosKitItemExclude)
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        TraceInfo.Exception(ex)
        Throw
      Catch ex As Exception
        TraceInfo.Exception(ex)
        ' Errors from this function also carry the GetDataTable prefix, the same as every other
        ' table-returning function here.
        Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
      End Try
      Return dtPosKitItemExclude
    End Using
  End Function

#End Region

End Class
