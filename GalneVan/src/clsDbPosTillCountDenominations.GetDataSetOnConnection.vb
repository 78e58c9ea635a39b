' Reads rows of the [PosTillCountDenominations] table (DenominationID, Name, Value, SortIndex)
' from SQL Server into the typed dataset clsDsPosTillCountDenominations or into a single typed
' row. Every method builds SELECT text, wraps it in a SqlCommand with a 60-second timeout on the
' caller's connection, and lets a SqlDataAdapter fill the result. The ParamArray overloads turn
' each SqlParameter's name into a column filter joined by AND, the Like overloads use LIKE for
' string values, and the Sort overloads append a caller-given ORDER BY. The GetDataRow overloads
' also run inside the caller's transaction and return only the first row, or Nothing. Each method
' runs inside a modPerformance.TraceObject and passes any exception to it. Failures are rethrown
' as an ApplicationException with the original as inner exception, except a thread abort, which is
' rethrown unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosTillCountDenominations

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed dataset.
  ''' </summary>
  '''   <param name="strOrderBy">The fields the dataset should be sorted by.</param>
  '''   <param name="scConnection">Current database connection.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetDataSetSort(  _
                        ByVal strOrderBy As String,  _
                        ByVal scConnection As SqlConnection  _
                        ) As clsDsPosTillCountDenominations
    ' The trace object's Using block spans the whole method, so it is disposed on both the return
    ' path and the throw path, after the Catch blocks below have passed the exception to it.
    Using cboSql As New modPerformance.TraceObject
      Try
        ' strOrderBy is appended as raw SQL text, not as a parameter, so it must be a valid ORDER
        ' BY list for this table, e.g. "[SortIndex], [Name]". When it is Nothing or empty, the
        ' text becomes "ORDER BY (SELECT NULL)", which SQL Server accepts as an ORDER BY that
        ' imposes no particular order, so the statement is valid either way.
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scCommand As New SqlCommand(strSql, scConnection)
          ' The timeout is 60 seconds, where SqlCommand would otherwise default to 30; every
          ' method here sets the same value.
          scCommand.CommandTimeout = 60
          ' Fill opens the connection if it is closed and closes it again afterwards; an already
          ' open connection is left open, so callers may pass either kind.
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Dim dsDenominations As New clsDsPosTillCountDenominations
            ' Rows go into the dataset's table named PosTillCountDenominations, and result columns
            ' are matched to that table's columns by name, so the SELECT list must keep these
            ' column names.
            sdaAdapater.Fill(dsDenominations, "PosTillCountDenominations")
            ' Returning from inside the Using blocks still disposes the adapter, the command and
            ' the trace object; the dataset is not in a Using block and passes to the caller
            ' intact.
            Return dsDenominations
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        ' ThreadAbortException is caught ahead of the general handler so that it is passed to the
        ' trace object and rethrown as it is, rather than wrapped in an ApplicationException.
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        ' Any other failure, such as a SQL error or a timeout, is rethrown as an
        ' ApplicationException. Its message is this fixed prefix plus the original message, and
        ' the original exception stays reachable through InnerException.
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed dataset.
  ''' </summary>
  '''   <param name="scConnection">Current database connection.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                    ByVal ParamArray aspParams() As SqlParameter _
                                    ) As clsDsPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      Try
        ' One condition text is collected per parameter, and the conditions are joined only after
        ' every parameter has passed the name check.
        Dim aliParams As New List(Of String)
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
        ' Each parameter name doubles as a column name, so callers choose the filter columns by
        ' naming their parameters after them. An empty ParamArray simply skips the loop.
        For Each spParam As SqlParameter In aspParams
          ' This check runs inside the Try, so the exception is caught by the general handler
          ' below. It reaches the caller wrapped a second time, with the usual prefix in front of
          ' this message.
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Trim strips '@' from both ends of the name to give the bracketed column, so
          ' "@SortIndex" becomes "[SortIndex] = @SortIndex".
          aliParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        ' With no parameters no WHERE is added and the whole table is returned. Parameters @Name
        ' and @Value give "WHERE [Name] = @Name AND [Value] = @Value", so a row must satisfy all
        ' of them.
        If aliParams.Count > 0 Then strSql &= " WHERE " & Join(aliParams.ToArray, " AND ")
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          ' The caller's SqlParameter objects are attached to this command itself. ADO.NET refuses
          ' a parameter already held by another command's collection, so these objects serve this
          ' one call. A DBNull value is compared with '=', which matches no row under SQL Server's
          ' default ANSI_NULLS setting.
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Dim dsDenominations As New clsDsPosTillCountDenominations
            ' The ParamArray overloads fill the dataset exactly as the unfiltered one does; only
            ' the statement text and the attached parameters differ.
            sdaAdapater.Fill(dsDenominations, "PosTillCountDenominations")
            Return dsDenominations
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed dataset.
  ''' </summary>
  '''   <param name="strOrderBy">The fields the dataset should be sorted by.</param>
  '''   <param name="scConnection">Current database connection.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetDataSetSort(  _
                        ByVal strOrderBy As String,  _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter _
                        ) As clsDsPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      Try
        ' Builds the same filtered statement as GetDataSet with parameters, then adds sorting.
        Dim aliParams As New List(Of String)
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
        For Each spParam As SqlParameter In aspParams
          ' A name without '@' stops the call before any SQL is sent; the exception is then
          ' wrapped by the general handler.
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          aliParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If aliParams.Count > 0 Then strSql &= " WHERE " & Join(aliParams.ToArray, " AND ")
        ' ORDER BY must follow the WHERE clause, which is why it is appended last. Parameter
        ' @Value with strOrderBy "[SortIndex]" gives "... WHERE [Value] = @Value ORDER BY
        ' [SortIndex]". An empty strOrderBy falls back to "(SELECT NULL)".
        strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          ' The parameter names in the statement text and in this collection come from the same
          ' objects, so they always agree.
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Dim dsDenominations As New clsDsPosTillCountDenominations
            sdaAdapater.Fill(dsDenominations, "PosTillCountDenominations")
            Return dsDenominations
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed dataset.
  '''   Only those columns used to perform a "LIKE" comparison will be matched.
  ''' </summary>
  '''   <param name="scConnection">Current database connection.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, _
                                        ByVal ParamArray aspParams() As SqlParameter _
                                        ) As clsDsPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      Try
        Dim aliParams As New List(Of String)
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Only a value whose runtime type is String gets LIKE; numbers, Nothing and DBNull take
          ' the '=' branch. No wildcards are added, so the caller puts % or _ into the value:
          ' @Name = "Coin%" matches names starting with Coin. @Name "N%" together with @Value 5
          ' gives "[Name] LIKE @Name AND [Value] = @Value".
          If TypeOf spParam.Value Is String Then
            aliParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            aliParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        ' The LIKE and '=' conditions are joined with AND in parameter order, so every condition
        ' must hold for a row to be returned.
        If aliParams.Count > 0 Then strSql &= " WHERE " & Join(aliParams.ToArray, " AND ")
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          ' The string values are sent as parameters, so any % or _ in them acts as a LIKE pattern
          ' and not as SQL text.
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Dim dsDenominations As New clsDsPosTillCountDenominations
            sdaAdapater.Fill(dsDenominations, "PosTillCountDenominations")
            Return dsDenominations
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed dataset.
  '''   Only those columns used to perform a "LIKE" comparison will be matched.
  ''' </summary>
  '''   <param name="strOrderBy">The fields the dataset should be sorted by.</param>
  '''   <param name="scConnection">Current database connection.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlConnection, _
                                            ByVal ParamArray aspParams() As SqlParameter _
                                            ) As clsDsPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      Try
        Dim aliParams As New List(Of String)
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' This is the same LIKE-or-equals choice as in GetDataSetLike, decided per parameter
          ' from the type of its Value.
          If TypeOf spParam.Value Is String Then
            aliParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            aliParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If aliParams.Count > 0 Then strSql &= " WHERE " & Join(aliParams.ToArray, " AND ")
        ' The sort clause goes after the LIKE filter. For example, @Name "C%" with strOrderBy
        ' "[Value] DESC" gives "... WHERE [Name] LIKE @Name ORDER BY [Value] DESC".
        strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Dim dsDenominations As New clsDsPosTillCountDenominations
            sdaAdapater.Fill(dsDenominations, "PosTillCountDenominations")
            Return dsDenominations
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed dataset.
  ''' </summary>
  '''   <param name="scConnection">Current database connection.</param>
  '''   <param name="intDenominationID">PosTillCountDenominations ID to filter on.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal intDenominationID As Integer) As clsDsPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      Try
        ' The ID always goes in as a parameter, never spliced into the text. An ID that matches no
        ' row gives an empty table rather than an exception, and the code places no limit on how
        ' many rows come back.
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          ' AddWithValue infers the SQL type from the Integer argument, so @DenominationID is sent
          ' as int.
          scCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Dim dsDenominations As New clsDsPosTillCountDenominations
            sdaAdapater.Fill(dsDenominations, "PosTillCountDenominations")
            Return dsDenominations
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed dataset.
  ''' </summary>
  '''   <param name="strOrderBy">The fields the dataset should be sorted by.</param>
  '''   <param name="scConnection">Current database connection.</param>
  '''   <param name="intDenominationID">PosTillCountDenominations ID to filter on.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetDataSetSort(  _
                        ByVal strOrderBy As String,  _
                        ByVal scConnection As SqlConnection,  _
                        ByVal intDenominationID As Integer  _
                        ) As clsDsPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      Try
        ' The ID filter and the caller's sort are combined in one statement, with ORDER BY after
        ' the WHERE and the same "(SELECT NULL)" fallback for an empty strOrderBy.
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Dim dsDenominations As New clsDsPosTillCountDenominations
            sdaAdapater.Fill(dsDenominations, "PosTillCountDenominations")
            Return dsDenominations
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataSet: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed dataset.
  ''' </summary>
  '''   <param name="scConnection">Current database connection.</param>
  '''   <param name="intDenominationID">PosTillCountDenominations ID to filter on.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
                                   ByVal intDenominationID As Integer _
                                   ) As clsDsPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      Try
        ' This runs the same statement as GetDataSet with an ID and likewise returns a whole
        ' dataset rather than a single row; the error message prefix names GetRecord instead.
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          ' As in GetDataSet, the ID is passed as an int parameter, and an unknown ID yields an
          ' empty table.
          scCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Dim dsDenominations As New clsDsPosTillCountDenominations
            sdaAdapater.Fill(dsDenominations, "PosTillCountDenominations")
            Return dsDenominations
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetRecord: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed dataset.
  ''' </summary>
  '''   <param name="scConnection">Current database connection.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
                                   ByVal ParamArray aspParams() As SqlParameter _
                                   ) As clsDsPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      Try
        Dim aliParams As New List(Of String)
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' These are the same '=' conditions as in GetDataSet with parameters, e.g.
          ' "@DenominationID" gives "[DenominationID] = @DenominationID".
          aliParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        ' Without parameters this returns every row despite the method's name; callers wanting one
        ' record must pass a filter that identifies it.
        If aliParams.Count > 0 Then strSql &= " WHERE " & Join(aliParams.ToArray, " AND ")
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Dim dsDenominations As New clsDsPosTillCountDenominations
            sdaAdapater.Fill(dsDenominations, "PosTillCountDenominations")
            Return dsDenominations
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetRecord: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed dataset.
  ''' </summary>
  '''   <param name="scConnection">Current database connection.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
                                       ByVal ParamArray aspParams() As SqlParameter _
                                       ) As clsDsPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      Try
        Dim aliParams As New List(Of String)
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' String values compare with LIKE and everything else with '='. Because of this, a
          ' numeric filter such as @DenominationID 7 still matches exactly while @Name "%5%"
          ' matches any name containing 5.
          If TypeOf spParam.Value Is String Then
            aliParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            aliParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If aliParams.Count > 0 Then strSql &= " WHERE " & Join(aliParams.ToArray, " AND ")
        Using scCommand As New SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Dim dsDenominations As New clsDsPosTillCountDenominations
            sdaAdapater.Fill(dsDenominations, "PosTillCountDenominations")
            Return dsDenominations
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetRecord: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed data row.
  ''' </summary>
  '''   <param name="scConnection">Current database connection.</param>
  '''   <param name="stTransaction">Current database transaction.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection,  _
                                    ByVal stTransaction As SqlTransaction  _
                                    ) As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      ' The result starts as Nothing and is returned unchanged when the query yields no rows, so
      ' callers must test the result for Nothing.
      Dim drReturn As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations = Nothing
      Try
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
        ' The command is enlisted in stTransaction. SqlCommand requires this while the connection
        ' has a pending local transaction, and Nothing may be passed when there is none.
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            ' A standalone typed table is filled here instead of a dataset; the table exists only
            ' inside this block, and the method returns a row taken from it.
            Using PosTillCountDenominations As New clsDbPosTillCountDenominations.clsDtPosTillCountDenominations
              ' Fill without a table name loads the rows straight into this typed table, mapping
              ' columns by name.
              sdaAdapater.Fill(PosTillCountDenominations)
              ' Only the first row is kept. With no WHERE and no ORDER BY, the server decides
              ' which row comes first, so this overload returns some row of the table rather than
              ' a chosen one.
              If PosTillCountDenominations.Rows.Count > 0 Then drReturn = PosTillCountDenominations.Rows(0)
            End Using
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataRow: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
      ' The return sits after the Try, so the found case and the not-found case both leave through
      ' this one point.
      Return drReturn
    End Using
  End Function

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed data row.
  ''' </summary>
  '''   <param name="scConnection">Current database connection.</param>
  '''   <param name="stTransaction">Current database transaction.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
                                    ByVal stTransaction As SqlTransaction, _
                                    ByVal ParamArray aspParams() As SqlParameter _
                                    ) As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      Dim drReturn As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations = Nothing
      Try
        Dim aliParams As New List(Of String)
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Each parameter becomes an equality condition on the column of the same name, as in
          ' GetDataSet with parameters.
          aliParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If aliParams.Count > 0 Then strSql &= " WHERE " & Join(aliParams.ToArray, " AND ")
        ' Running inside the caller's transaction lets this read see rows that transaction has
        ' changed but not yet committed.
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Using PosTillCountDenominations As New clsDbPosTillCountDenominations.clsDtPosTillCountDenominations
              sdaAdapater.Fill(PosTillCountDenominations)
              ' When several rows match, the first is still the only one returned, and with no
              ' ORDER BY the server decides which one that is. No match leaves drReturn as
              ' Nothing.
              If PosTillCountDenominations.Rows.Count > 0 Then drReturn = PosTillCountDenominations.Rows(0)
            End Using
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataRow: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
      Return drReturn
    End Using
  End Function

  '''---------------------------------------------------------------------------------------------------------------------
  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed data row.
  ''' </summary>
  '''   <param name="scConnection">Current database connection.</param>
  '''   <param name="stTransaction">Current database transaction.</param>
  '''---------------------------------------------------------------------------------------------------------------------
  Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, _
                                        ByVal stTransaction As SqlTransaction, _
                                        ByVal ParamArray aspParams() As SqlParameter _
                                        ) As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      Dim drReturn As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations = Nothing
      Try
        Dim aliParams As New List(Of String)
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' String values match with LIKE, other values with '='. A pattern such as "C%" can
          ' therefore match many rows, of which only the first is returned.
          If TypeOf spParam.Value Is String Then
            aliParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            aliParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If aliParams.Count > 0 Then strSql &= " WHERE " & Join(aliParams.ToArray, " AND ")
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Using PosTillCountDenominations As New clsDbPosTillCountDenominations.clsDtPosTillCountDenominations
              sdaAdapater.Fill(PosTillCountDenominations)
              ' The result is a single row taken from the LIKE-filtered table, or Nothing when
              ' nothing matched.
              If PosTillCountDenominations.Rows.Count > 0 Then drReturn = PosTillCountDenominations.Rows(0)
            End Using
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataRow: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
      Return drReturn
    End Using
  End Function

  ''' <summary>
  '''   Gets data from the underlying table [PosTillCountDenominations] and returns it in a strongly typed data row.
  ''' </summary>
  ''' <param name="scConnection">Current database connection.</param>
  ''' <param name="stTransaction">Current database transaction.</param>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intDenominationID As Integer) As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations
    Using cboSql As New modPerformance.TraceObject
      Dim drReturn As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations = Nothing
      Try
        ' This is the keyed form of GetDataRow: the statement filters on @DenominationID and runs
        ' inside stTransaction like the other row overloads.
        Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
        Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
          scCommand.CommandTimeout = 60
          ' The ID is sent as an int parameter; an ID that is not in the table yields no rows, so
          ' the method returns Nothing.
          scCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
          Using sdaAdapater As New SqlDataAdapter(scCommand)
            Using PosTillCountDenominations As New clsDbPosTillCountDenominations.clsDtPosTillCountDenominations
              sdaAdapater.Fill(PosTillCountDenominations)
              ' If more than one row carried this ID, only the first returned by the server would
              ' be kept.
              If PosTillCountDenominations.Rows.Count > 0 Then drReturn = PosTillCountDenominations.Rows(0)
            End Using
          End Using
        End Using
      Catch err As System.Threading.ThreadAbortException
        cboSql.Exception(err)
        Throw
      Catch Ex As Exception
        cboSql.Exception(Ex)
        ' Errors are wrapped with the GetDataRow prefix, the same as in the other row overloads.
        Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataRow: Error retrieving data from table ""PosTillCountDenominations"": " & Ex.Message, Ex)
      End Try
      Return drReturn
    End Using
  End Function


End Class
