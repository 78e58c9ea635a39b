' Reads rows of the GiftCardLog table over a caller-supplied SqlConnection into either a
' clsDtGiftCardLog table or a clsDsGiftCardLog dataset. Every function builds a SELECT of the same
' eight columns and adds a WHERE clause, either for one GiftCardLogID or from SqlParameters whose
' names also serve as column names. Some functions then append an ORDER BY text, and all of them
' run the query through a SqlDataAdapter with a 60-second timeout. The Like variants compare
' string-valued parameters with LIKE and other values with =, while the remaining filtered
' variants use = throughout. Each call runs inside a modPerformance.TraceObject that is handed any
' exception, and failures other than thread aborts come back as an ApplicationException with the
' original as the inner exception.
Partial Public NotInheritable Class clsDbGiftCardLog

  Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, ParamArray aspParams As SqlClient.SqlParameter()) As clsDtGiftCardLog
    ' The tracer spans the whole query, and Using disposes it on every exit path, including after
    ' the rethrows in the Catch blocks.
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        Dim lstQueryParts As New List(Of String)
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
        For Each sp As SqlClient.SqlParameter In aspParams
          ' Checked before any SQL is built, because the name is written into the text twice: once
          ' stripped as the column and once as the placeholder. The exception is raised inside the
          ' Try, so it reaches the caller wrapped by the general Catch below.
          If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          ' Only a value whose runtime type is String gets LIKE, so its wildcards take effect. For
          ' example, "Main%" in "@SiteName" yields "[SiteName] LIKE @SiteName" and matches any
          ' site name starting with Main. A Guid, a number, Nothing or DBNull falls through to the
          ' equality branch.
          If TypeOf sp.Value Is String Then
            lstQueryParts.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
          Else
            ' For example, "@GiftCardID" holding a Guid gives "[GiftCardID] = @GiftCardID".
            lstQueryParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
          End If
        Next

        ' Clauses are joined with AND, so a row must satisfy all of them, as in "WHERE [SiteName]
        ' LIKE @SiteName AND [GiftCardID] = @GiftCardID". The clause is skipped when no parameters
        ' were passed, which leaves the query unfiltered.
        If lstQueryParts.Count > 0 Then
          strCommand &= " WHERE " & Join(lstQueryParts.ToArray, " AND ")
        End If
        ' strOrderBy goes into the command text exactly as given, after the WHERE clause, so it
        ' must be an ORDER BY list this table accepts, such as "[TimestampUTC] DESC".
        strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          ' The timeout is in seconds. A query still running after 60 seconds raises a
          ' SqlException, which the general Catch wraps.
          scmCommand.CommandTimeout = 60
          ' The caller's own SqlParameter objects are attached to this command, so each call needs
          ' fresh ones. ADO.NET throws an ArgumentException when a parameter already belongs to
          ' another command's collection.
          scmCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetDataTableLikeSort = New clsDtGiftCardLog
            ' Fill opens the connection if it is closed and closes it again afterwards, but leaves
            ' an already open connection open. A query that matches nothing yields an empty table,
            ' not Nothing.
            sdaAdapter.Fill(GetDataTableLikeSort)
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        ' Thread aborts are traced and rethrown unchanged, so the general Catch below never wraps
        ' them.
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        ' Any other failure is rethrown as an ApplicationException, including the missing-"@"
        ' check, SQL errors and timeouts. The original exception is kept as InnerException and its
        ' message is appended.
        Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fetches the rows whose GiftCardLogID equals the given Guid into a clsDtGiftCardLog table. If
  ''' nothing matches, the table comes back empty.
  ''' </summary>
  Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection, guidGiftCardLogID As Guid) As clsDtGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID"
        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          ' AddWithValue infers the SQL type from the Guid, so the placeholder is bound as a
          ' uniqueidentifier.
          scmCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetDataTable = New clsDtGiftCardLog
            sdaAdapter.Fill(GetDataTable)
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Same lookup as GetDataTable by ID, with the caller's ORDER BY text appended after the fixed
  ''' WHERE.
  ''' </summary>
  Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, guidGiftCardLogID As Guid) As clsDtGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        ' When strOrderBy is empty or Nothing, "ORDER BY (SELECT NULL)" is emitted. This is valid
        ' T-SQL that imposes no particular order, so the statement still parses without a sort
        ' column. Otherwise the text is appended verbatim.
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          scmCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetDataTableSort = New clsDtGiftCardLog
            sdaAdapter.Fill(GetDataTableSort)
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Loads every row of GiftCardLog, unfiltered and unsorted, into a new clsDsGiftCardLog.
  ''' </summary>
  Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection) As clsDsGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetDataSet = New clsDsGiftCardLog
            ' Rows go into the dataset table named "GiftCardLog", and Fill creates a table of that
            ' name if the dataset has none.
            sdaAdapter.Fill(GetDataSet, "GiftCardLog")
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Loads the whole table into a dataset, sorted by strOrderBy. An empty order falls back to
  ''' (SELECT NULL), as in GetDataTableSort.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection) As clsDsGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetDataSetSort = New clsDsGiftCardLog
            sdaAdapter.Fill(GetDataSetSort, "GiftCardLog")
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        Dim lstQueryParts As New List(Of String)
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
        For Each sp As SqlClient.SqlParameter In aspParams
          ' Trim removes "@" from both ends of the name, so "@Operation" becomes the column
          ' "Operation". The placeholder keeps the full name.
          If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          lstQueryParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
        Next

        ' Several parameters are combined with AND. An empty ParamArray leaves the WHERE out and
        ' returns all rows.
        If lstQueryParts.Count > 0 Then
          strCommand &= " WHERE " & Join(lstQueryParts.ToArray, " AND ")
        End If

        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          ' The same ownership rule as in GetDataTableLikeSort applies: these parameter objects
          ' remain attached to this command's collection after the call.
          scmCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetDataSet = New clsDsGiftCardLog
            sdaAdapter.Fill(GetDataSet, "GiftCardLog")
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Exact-match filter as in GetDataSet, followed by the caller's ORDER BY.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        Dim lstQueryParts As New List(Of String)
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
        For Each sp As SqlClient.SqlParameter In aspParams
          If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          lstQueryParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
        Next

        If lstQueryParts.Count > 0 Then
          strCommand &= " WHERE " & Join(lstQueryParts.ToArray, " AND ")
        End If
        ' The ORDER BY has to follow the WHERE in T-SQL, so it is appended only after the filter.
        ' With strOrderBy empty, the (SELECT NULL) placeholder keeps the statement valid.
        strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          scmCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetDataSetSort = New clsDsGiftCardLog
            sdaAdapter.Fill(GetDataSetSort, "GiftCardLog")
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Mixed filter without sorting, filling a dataset: string values use LIKE and other values use
  ''' =, with all clauses ANDed.
  ''' </summary>
  Friend Shared Function GetDataSetLike(scConnection As SqlClient.SqlConnection, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        Dim lstQueryParts As New List(Of String)
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
        For Each sp As SqlClient.SqlParameter In aspParams
          If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          ' The test looks at the runtime value, not at SqlDbType. A parameter declared as
          ' NVarChar but left with a Nothing value is therefore compared with = instead of LIKE.
          If TypeOf sp.Value Is String Then
            lstQueryParts.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
          Else
            lstQueryParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
          End If
        Next

        If lstQueryParts.Count > 0 Then
          strCommand &= " WHERE " & Join(lstQueryParts.ToArray, " AND ")
        End If

        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          scmCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetDataSetLike = New clsDsGiftCardLog
            sdaAdapter.Fill(GetDataSetLike, "GiftCardLog")
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Combines GetDataSetLike's mixed LIKE/= filter with the caller's ORDER BY. It fills a dataset,
  ''' unlike GetDataTableLikeSort, which returns a single table from the same query.
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        Dim lstQueryParts As New List(Of String)
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
        For Each sp As SqlClient.SqlParameter In aspParams
          If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          If TypeOf sp.Value Is String Then
            lstQueryParts.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
          Else
            lstQueryParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
          End If
        Next

        If lstQueryParts.Count > 0 Then
          strCommand &= " WHERE " & Join(lstQueryParts.ToArray, " AND ")
        End If
        ' The sort is applied after the pattern filter, so it orders only the matching rows.
        strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          scmCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetDataSetLikeSort = New clsDsGiftCardLog
            sdaAdapter.Fill(GetDataSetLikeSort, "GiftCardLog")
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Dataset version of the lookup by GiftCardLogID. GetRecord(scConnection, guid) runs the
  ''' identical query and fills the same kind of dataset.
  ''' </summary>
  Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, guidGiftCardLogID As Guid) As clsDsGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID"
        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          ' The Guid is bound as a parameter rather than written into the text, so only the value
          ' changes between calls.
          scmCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetDataSet = New clsDsGiftCardLog
            sdaAdapter.Fill(GetDataSet, "GiftCardLog")
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' ID lookup plus ordering; the ORDER BY text follows the fixed WHERE on GiftCardLogID.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, guidGiftCardLogID As Guid) As clsDsGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          scmCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetDataSetSort = New clsDsGiftCardLog
            sdaAdapter.Fill(GetDataSetSort, "GiftCardLog")
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Runs the same SELECT by ID as GetDataSet and returns a new clsDsGiftCardLog. A missing ID is
  ''' signalled only by an empty GiftCardLog table in the result, not by Nothing or an exception.
  ''' </summary>
  Friend Shared Function GetRecord(scConnection As SqlClient.SqlConnection, guidGiftCardLogID As Guid) As clsDsGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID"
        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          scmCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetRecord = New clsDsGiftCardLog
            sdaAdapter.Fill(GetRecord, "GiftCardLog")
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        ' Errors here are labelled GetRecord rather than GetDataSet, which is the only behavioural
        ' difference from that overload.
        Throw New ApplicationException("clsDbGiftCardLog.GetRecord: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Exact-match counterpart of GetRecordLike: every parameter is compared with =. Nothing limits
  ''' the result to one row, so parameters that match several rows return all of them.
  ''' </summary>
  Friend Shared Function GetRecord(scConnection As SqlClient.SqlConnection, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        Dim lstQueryParts As New List(Of String)
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
        For Each sp As SqlClient.SqlParameter In aspParams
          If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          ' String values are bound literally here, so "Main%" matches only a value that is
          ' exactly "Main%".
          lstQueryParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
        Next

        If lstQueryParts.Count > 0 Then
          strCommand &= " WHERE " & Join(lstQueryParts.ToArray, " AND ")
        End If

        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          scmCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetRecord = New clsDsGiftCardLog
            sdaAdapter.Fill(GetRecord, "GiftCardLog")
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        Throw New ApplicationException("clsDbGiftCardLog.GetRecord: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' LIKE-capable version of GetRecord: string parameters act as patterns and other values as
  ''' equality, with all clauses ANDed.
  ''' </summary>
  Friend Shared Function GetRecordLike(scConnection As SqlClient.SqlConnection, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsGiftCardLog
    Using trcTracer As New modPerformance.TraceObject
      Try
        Dim strCommand As String
        Dim lstQueryParts As New List(Of String)
        strCommand = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
        For Each sp As SqlClient.SqlParameter In aspParams
          If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
          ' The same runtime-type test as the other Like functions decides between LIKE and =.
          If TypeOf sp.Value Is String Then
            lstQueryParts.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
          Else
            lstQueryParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
          End If
        Next

        If lstQueryParts.Count > 0 Then
          strCommand &= " WHERE " & Join(lstQueryParts.ToArray, " AND ")
        End If

        Using scmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scmCommand.CommandTimeout = 60
          scmCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
            GetRecordLike = New clsDsGiftCardLog
            ' Every matching row is loaded into the GiftCardLog table, however many there are.
            sdaAdapter.Fill(GetRecordLike, "GiftCardLog")
          End Using
        End Using
      Catch Ex As System.Threading.ThreadAbortException
        trcTracer.Exception(Ex)
        Throw
      Catch Ex As Exception
        trcTracer.Exception(Ex)
        Throw New ApplicationException("clsDbGiftCardLog.GetRecord: Error retrieving data from table ""GiftCardLog"": " & Ex.Message, Ex)
      End Try
    End Using
  End Function

End Class
