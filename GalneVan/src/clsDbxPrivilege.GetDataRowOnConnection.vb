' Reads rows of the xPrivilege table through ADO.NET and returns them in one of three forms: a
' filled clsDsxPrivilege set, a clsDtxPrivilege table, or the first clsDrxPrivilege row. Every
' method selects the same eight columns and differs only in how it filters and sorts: by a fixed
' PrivilegeID parameter, by a WHERE list built from caller-supplied SqlParameter names, by LIKE
' matching for string values, or by ORDER BY text. The data-set methods open and dispose their own
' connection from g_strConnectionString, while the row and table methods run on a connection the
' caller passes in and never dispose it. Each method hands failures to a TraceObject and wraps
' them in an ApplicationException, except thread aborts, which are rethrown unchanged.
Partial Public NotInheritable Class clsDbxPrivilege
  ' ====================================================================================================
  Friend Shared Function GetDataSetLikeSort( _
    ByVal strOrderBy As String, _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDsxPrivilege ' Encapsulate data
    ' Filters xPrivilege by any number of named parameters, using LIKE for String values and = for
    ' the rest, sorts the result by strOrderBy, and fills a new clsDsxPrivilege. For example,
    ' @AccessID holding a Guid plus @AccessDescription = "Adm%" with an empty strOrderBy gives
    ' "... FROM [xPrivilege] WHERE [AccessID] = @AccessID AND [AccessDescription] LIKE
    ' @AccessDescription ORDER BY (SELECT NULL)". With no parameters, no WHERE is added and every
    ' row is returned.
    Using tpTrace As New TraceObject
      Try
        Dim strCommand As String ' SQL command
        Dim aList As New List(Of String) ' Where list
        strCommand = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege]"
        ' Process parameters
        Dim spThis As SqlClient.SqlParameter
        ' Each parameter name doubles as a column name, so "@AccessView" yields "[AccessView] =
        ' @AccessView". Every name must therefore match a column of xPrivilege, or the server
        ' rejects the command when Fill runs. This loop finishes before any connection is opened,
        ' so a bad name fails without a round trip.
        For Each spThis In aspParams
          If Not spThis.ParameterName.StartsWith("@") Then
            ' A name without '@' would not line up with a placeholder in the text, so it is
            ' refused here. Because this throw sits inside the Try, the caller receives it wrapped
            ' in the outer ApplicationException.
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
          Else
            ' Only a value that is a String takes the LIKE branch, so any wildcards such as % and
            ' _ come from the caller's value, and a string without them behaves much like
            ' equality. Nothing, DBNull and values of every other type take the exact-match
            ' branch.
            If TypeOf spThis.Value Is String Then
              ' Do a match with wildcards
              aList.Add("[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spThis.ParameterName)
            Else
              ' Do an exact match
              aList.Add("[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThis.ParameterName)
            End If
          End If
        Next
        If aList.Count > 0 Then
          ' Join puts AND between the terms, so a row has to satisfy every parameter at once.
          strCommand &= " WHERE " & Join(aList.ToArray, " AND ")
        End If
        ' ORDER BY has to come after the WHERE clause. strOrderBy is inserted as SQL text rather
        ' than as a parameter, so it must be a valid sort list such as "[AccessDescription] DESC".
        strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy) ' Add order by
        ' The data-set methods own their connection. Using closes it even when Fill throws, so the
        ' explicit Close further down only runs on the success path.
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
            ' CommandTimeout is in seconds, double the default of 30. The caller's own
            ' SqlParameter objects are added to this command, and a SqlParameter can belong to
            ' only one SqlParameterCollection at a time.
            scCommand.CommandTimeout = 60 : scCommand.Parameters.AddRange(aspParams)
            Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
              ' Load data into data set
              GetDataSetLikeSort = New clsDsxPrivilege
              ' Passing a table name to Fill puts the rows into the set's table called
              ' "xPrivilege", and the adapter creates that table if the set has none by that name.
              sdaData.Fill(GetDataSetLikeSort, "xPrivilege")
            End Using
          End Using
          scConnection.Close()
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        ' Thread aborts are traced and rethrown as they are, so the general handler below never
        ' wraps them.
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        ' Every other failure, including the '@' check above, is wrapped with the original kept as
        ' InnerException, so the server's error detail is still reachable.
        Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetDataSet( _
    ByVal guidPrivilegeID As Guid _
  ) As clsDsxPrivilege ' Encapsulate data from table or view "xPrivilege"
    ' Loads the rows whose PrivilegeID equals guidPrivilegeID into a new clsDsxPrivilege on a
    ' connection this method opens itself. An unknown ID returns the set with no rows rather than
    ' throwing.
    Using tpTrace As New TraceObject
      Try
        ' Build SQL command
        Dim strCommand As String = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege] " & _
          "WHERE [PrivilegeID] = @PrivilegeID"
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
            ' The single placeholder @PrivilegeID is the only input to the SQL text here, and the
            ' Guid reaches the server only as its parameter value.
            scCommand.CommandTimeout = 60
            ' Add parameters
            scCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
            Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
              ' Load data into data set
              GetDataSet = New clsDsxPrivilege
              sdaData.Fill(GetDataSet, "xPrivilege")
            End Using
          End Using
          scConnection.Close()
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        ' The trace receives the original exception before it is wrapped, so the logged type is
        ' the real one rather than ApplicationException.
        tpTrace.Exception(eException)
        Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetDataSetSort( _
    ByVal strOrderBy As String, _
    ByVal guidPrivilegeID As Guid _
  ) As clsDsxPrivilege ' Encapsulate data from table or view "xPrivilege"
    ' Runs the same PrivilegeID lookup as GetDataSet and appends strOrderBy as an ORDER BY.
    ' Because the filter is on a single ID, the sort only changes anything when several rows share
    ' that ID. An empty or Nothing strOrderBy becomes (SELECT NULL).
    Using tpTrace As New TraceObject
      Try
        ' Build SQL command
        Dim strCommand As String = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
            "FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
            scCommand.CommandTimeout = 60
            ' Add parameters
            scCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
            Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
              ' Load data into data set
              GetDataSetSort = New clsDsxPrivilege
              sdaData.Fill(GetDataSetSort, "xPrivilege")
            End Using
          End Using
          ' Only reached when Fill succeeds; on failure the enclosing Using disposes the
          ' connection instead.
          scConnection.Close()
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetRecord( _
    ByVal guidPrivilegeID As Guid _
  ) As clsDsxPrivilege ' Encapsulate data from table or view "xPrivilege"
    ' Returns a whole clsDsxPrivilege rather than a single row, holding every row whose
    ' PrivilegeID matches. Its query and connection handling are the same as GetDataSet(Guid);
    ' only the wording of the wrapping exception differs.
    Using tpTrace As New TraceObject
      Try
        ' Build SQL command
        Dim strCommand As String = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege] " & _
          "WHERE [PrivilegeID] = @PrivilegeID"
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
            scCommand.CommandTimeout = 60
            ' Add parameters
            scCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
            Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
              ' Load data into data set
              GetRecord = New clsDsxPrivilege
              sdaData.Fill(GetRecord, "xPrivilege")
            End Using
          End Using
          scConnection.Close()
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        ' The wrapper's message names the method and table, and the server's own text follows it
        ' after the colon.
        Throw New ApplicationException("clsDbxPrivilege.GetRecord: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetRecord( _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDsxPrivilege ' Encapsulate data
    ' Exact-match form of the parameter filter. Every parameter becomes "[Name] = @Name" whatever
    ' its value type, so a string such as "Adm%" is compared literally rather than as a pattern.
    ' The rows go into a new clsDsxPrivilege on a connection this method opens and disposes.
    Using tpTrace As New TraceObject
      Try
        Dim strCommand As String ' SQL command
        Dim aList As New List(Of String) ' Where list
        strCommand = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege]"
        ' Process parameters
        Dim spThis As SqlClient.SqlParameter
        For Each spThis In aspParams
          If Not spThis.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
          Else
            ' Do an exact match
            aList.Add("[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThis.ParameterName)
          End If
        Next
        If aList.Count > 0 Then
          ' With an empty aList no WHERE is added, so calling this with no arguments loads the
          ' whole table into the set.
          strCommand &= " WHERE " & Join(aList.ToArray, " AND ")
        End If
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
            scCommand.CommandTimeout = 60 : scCommand.Parameters.AddRange(aspParams)
            Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
              ' Load data into data set
              GetRecord = New clsDsxPrivilege
              sdaData.Fill(GetRecord, "xPrivilege")
            End Using
          End Using
          scConnection.Close()
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        Throw New ApplicationException("clsDbxPrivilege.GetRecord: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetRecordLike( _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDsxPrivilege ' Encapsulate data
    ' Builds its WHERE list the same way as GetDataSetLikeSort, with LIKE for String values and =
    ' for everything else, but adds no ORDER BY. Row order in the returned set is therefore
    ' whatever the server produces.
    Using tpTrace As New TraceObject
      Try
        Dim strCommand As String ' SQL command
        Dim aList As New List(Of String) ' Where list
        strCommand = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege]"
        ' Process parameters
        Dim spThis As SqlClient.SqlParameter
        For Each spThis In aspParams
          If Not spThis.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
          Else
            ' Any String value goes through LIKE, so a literal % or _ inside it acts as a wildcard
            ' unless the caller escapes it in the value.
            If TypeOf spThis.Value Is String Then
              ' Do a match with wildcards
              aList.Add("[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spThis.ParameterName)
            Else
              ' Do an exact match
              aList.Add("[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThis.ParameterName)
            End If
          End If
        Next
        If aList.Count > 0 Then
          strCommand &= " WHERE " & Join(aList.ToArray, " AND ")
        End If
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
            scCommand.CommandTimeout = 60 : scCommand.Parameters.AddRange(aspParams)
            Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
              ' Load data into data set
              GetRecordLike = New clsDsxPrivilege
              sdaData.Fill(GetRecordLike, "xPrivilege")
            End Using
          End Using
          scConnection.Close()
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        ' The abort handler and the wrapping handler are the same in every method in this class,
        ' so the caller always sees either the raw abort or an ApplicationException.
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        Throw New ApplicationException("clsDbxPrivilege.GetRecord: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetDataRow( _
    ByVal scConnection As SqlClient.SqlConnection _
  ) As clsDbxPrivilege.clsDrxPrivilege ' Encapsulate data from table or view "xPrivilege"
    ' Reads the whole xPrivilege table on the caller's connection and keeps only the first row, or
    ' returns Nothing if the table is empty. With neither WHERE nor ORDER BY, which row comes
    ' first is left to the server.
    Using tpTrace As New TraceObject
      ' Starts as Nothing, so an empty result returns Nothing. The Return sits after the Try, so
      ' this variable is what leaves the method on success.
      Dim drxData As clsDbxPrivilege.clsDrxPrivilege = Nothing
      Try
        ' Build SQL command
        Dim strCommand As String = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege]"
        ' This method neither opens nor disposes scConnection. SqlDataAdapter.Fill opens a closed
        ' connection for the duration of the call and closes it again, and leaves an already open
        ' one open.
        Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scCommand.CommandTimeout = 60 ' Increase timeout
          Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
            Using dtData As New clsDbxPrivilege.clsDtxPrivilege
              ' Load data into data table
              sdaData.Fill(dtData)
              ' Only Rows(0) is returned; any further rows are not.
              If dtData.Rows.Count > 0 Then _
                drxData = dtData.Rows(0)
            End Using
          End Using
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        Throw New ApplicationException("clsDbxPrivilege.GetDataRow: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
      ' Reached only when no exception escaped, with either the first row or Nothing.
      Return drxData
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetDataRow( _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDbxPrivilege.clsDrxPrivilege ' Encapsulate data
    ' Applies an exact-match filter on the caller's connection and returns the first matching row,
    ' or Nothing if none match. Passing @PrivilegeID with a Guid performs the same lookup as the
    ' Guid overload further down. When several rows match, only the first is returned.
    Using tpTrace As New TraceObject
      Dim drxData As clsDbxPrivilege.clsDrxPrivilege = Nothing
      Try
        Dim strCommand As String ' SQL command
        Dim aList As New List(Of String) ' Where list
        strCommand = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege]"
        ' Process parameters
        Dim spThis As SqlClient.SqlParameter
        For Each spThis In aspParams
          If Not spThis.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
          Else
            ' Do an exact match
            aList.Add("[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThis.ParameterName)
          End If
        Next
        If aList.Count > 0 Then
          strCommand &= " WHERE " & Join(aList.ToArray, " AND ")
        End If
        ' The same parameter objects that were named in the WHERE text are added to the command,
        ' so each placeholder finds its value.
        Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scCommand.CommandTimeout = 60 ' Increase timeout
          ' Add parameters
          scCommand.Parameters.AddRange(aspParams)
          Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
            Using dtData As New clsDbxPrivilege.clsDtxPrivilege
              ' Load data into data table
              sdaData.Fill(dtData)
              ' A non-empty result means at least one row satisfied every term in the WHERE list.
              If dtData.Rows.Count > 0 Then _
                  drxData = dtData.Rows(0)
            End Using
          End Using
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        Throw New ApplicationException("clsDbxPrivilege.GetDataRow: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
      Return drxData
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetDataRowLike( _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDbxPrivilege.clsDrxPrivilege ' Encapsulate data
    ' Works like GetDataRow with parameters, except that String values use LIKE. For example,
    ' @AccessDescription = "%Admin%" returns the first row whose description contains Admin, or
    ' Nothing when no row does.
    Using tpTrace As New TraceObject
      Dim drxData As clsDbxPrivilege.clsDrxPrivilege = Nothing
      Try
        Dim strCommand As String ' SQL command
        Dim aList As New List(Of String) ' Where list
        strCommand = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege]"
        ' Process parameters
        Dim spThis As SqlClient.SqlParameter
        For Each spThis In aspParams
          If Not spThis.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
          Else
            If TypeOf spThis.Value Is String Then
              ' Do a match with wildcards
              aList.Add("[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spThis.ParameterName)
            Else
              ' Do an exact match
              aList.Add("[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThis.ParameterName)
            End If
          End If
        Next
        If aList.Count > 0 Then
          ' With no arguments no WHERE is added, and the call returns the first row of the whole
          ' table, as the single-argument GetDataRow does.
          strCommand &= " WHERE " & Join(aList.ToArray, " AND ")
        End If
        Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scCommand.CommandTimeout = 60 ' Increase timeout
          ' Add parameters
          scCommand.Parameters.AddRange(aspParams)
          Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
            Using dtData As New clsDbxPrivilege.clsDtxPrivilege
              ' Load data into data table
              sdaData.Fill(dtData)
              ' When a pattern matches several rows, the first one the server returns is the one
              ' kept.
              If dtData.Rows.Count > 0 Then _
                drxData = dtData.Rows(0)
            End Using
          End Using
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        Throw New ApplicationException("clsDbxPrivilege.GetDataRow: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
      Return drxData
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetDataRow( _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal guidPrivilegeID As Guid _
  ) As clsDbxPrivilege.clsDrxPrivilege ' Encapsulate data from table or view "xPrivilege"
    ' Looks up a fixed PrivilegeID on the caller's connection and returns the matching row, or
    ' Nothing if no row has that ID.
    Using tpTrace As New TraceObject
      Dim drxData As clsDbxPrivilege.clsDrxPrivilege = Nothing
      Try
        ' Build SQL command
        Dim strCommand As String = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege] " & _
          "WHERE [PrivilegeID] = @PrivilegeID"
        Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scCommand.CommandTimeout = 60 ' Increase timeout
          ' Add parameters
          scCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
          Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
            Using dtData As New clsDbxPrivilege.clsDtxPrivilege
              ' Load data into data table
              sdaData.Fill(dtData)
              ' With several rows sharing the ID, the first one returned is kept and the rest are
              ' not.
              If dtData.Rows.Count > 0 Then _
                drxData = dtData.Rows(0)
            End Using
          End Using
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        Throw New ApplicationException("clsDbxPrivilege.GetDataRow: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
      Return drxData
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetDataTable( _
    ByVal scConnection As SqlClient.SqlConnection _
  ) As clsDbxPrivilege.clsDtxPrivilege ' Encapsulate data from table or view "xPrivilege"
    ' Loads every row of xPrivilege into a new clsDtxPrivilege on the caller's connection. An
    ' empty table gives an empty clsDtxPrivilege rather than Nothing.
    Using tpTrace As New TraceObject
      Try
        ' Build SQL command
        Dim strCommand As String = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege]"
        Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scCommand.CommandTimeout = 60
          Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
            ' The table is created before Fill, so the function value is set even when Fill adds
            ' no rows.
            GetDataTable = New clsDbxPrivilege.clsDtxPrivilege
            ' Load data into data table
            sdaData.Fill(GetDataTable)
          End Using
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetDataTableSort( _
    ByVal strOrderBy As String, _
    ByVal scConnection As SqlClient.SqlConnection _
  ) As clsDbxPrivilege.clsDtxPrivilege ' Encapsulate data from table or view "xPrivilege"
    ' Same as GetDataTable with strOrderBy placed after FROM. For example, "[AccessDescription]"
    ' gives "... FROM [xPrivilege] ORDER BY [AccessDescription]", and an empty value gives ORDER
    ' BY (SELECT NULL).
    Using tpTrace As New TraceObject
      Try
        ' Build SQL command
        Dim strCommand As String = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
        Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scCommand.CommandTimeout = 60
          Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
            ' Fill loads rows in the order the query returns them, so the table's rows follow the
            ' ORDER BY.
            GetDataTableSort = New clsDbxPrivilege.clsDtxPrivilege
            ' Load data into data table
            sdaData.Fill(GetDataTableSort)
          End Using
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetDataTable( _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDbxPrivilege.clsDtxPrivilege ' Encapsulate data
    ' Returns an exact-match filtered table on the caller's connection. For example, @AccessID and
    ' @PrivilegeID give "WHERE [AccessID] = @AccessID AND [PrivilegeID] = @PrivilegeID", and no
    ' parameters give the whole table.
    Using tpTrace As New TraceObject
      Try
        Dim strCommand As String ' SQL command
        Dim aList As New List(Of String) ' Where list
        strCommand = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege]"
        ' Process parameters
        Dim spThis As SqlClient.SqlParameter
        For Each spThis In aspParams
          If Not spThis.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
          Else
            ' Do an exact match
            aList.Add("[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThis.ParameterName)
          End If
        Next
        ' The WHERE is only added when at least one parameter was supplied, so the text never ends
        ' in a bare WHERE.
        If aList.Count > 0 Then
          strCommand &= " WHERE " & Join(aList.ToArray, " AND ")
        End If
        Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scCommand.CommandTimeout = 60 : scCommand.Parameters.AddRange(aspParams)
          Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
            ' Load data into data table
            GetDataTable = New clsDbxPrivilege.clsDtxPrivilege
            sdaData.Fill(GetDataTable)
          End Using
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
    End Using
  End Function
  ' ====================================================================================================
  Friend Shared Function GetDataTableSort( _
    ByVal strOrderBy As String, _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter _
  ) As clsDbxPrivilege.clsDtxPrivilege ' Encapsulate data
    ' Combines the exact-match WHERE list with an ORDER BY, and is the only connection-taking
    ' method that both filters and sorts.
    Using tpTrace As New TraceObject
      Try
        Dim strCommand As String ' SQL command
        Dim aList As New List(Of String) ' Where list
        strCommand = _
          "SELECT " & _
            "[PrivilegeID], " & _
            "[AccessID], " & _
            "[AccessDescription], " & _
            "[AccessInsert], " & _
            "[AccessUpdate], " & _
            "[AccessDelete], " & _
            "[AccessView], " & _
            "[AccessIsActive] " & _
          "FROM [xPrivilege]"
        ' Process parameters
        Dim spThis As SqlClient.SqlParameter
        For Each spThis In aspParams
          If Not spThis.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
          Else
            ' Do an exact match
            aList.Add("[" & spThis.ParameterName.Trim(New Char() {"@"c}) & "] = " & spThis.ParameterName)
          End If
        Next
        If aList.Count > 0 Then
          strCommand &= " WHERE " & Join(aList.ToArray, " AND ")
        End If
        ' With strOrderBy "[AccessDescription] DESC" and the single parameter @AccessID, the
        ' command ends "WHERE [AccessID] = @AccessID ORDER BY [AccessDescription] DESC".
        strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy) ' Add sort
        Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
          scCommand.CommandTimeout = 60 : scCommand.Parameters.AddRange(aspParams)
          Using sdaData As New SqlClient.SqlDataAdapter(scCommand)
            ' Load data into data table
            GetDataTableSort = New clsDbxPrivilege.clsDtxPrivilege
            sdaData.Fill(GetDataTableSort)
          End Using
        End Using
      Catch eThreadAbort As Threading.ThreadAbortException
        tpTrace.Exception(eThreadAbort)
        Throw
      Catch eException As Exception
        tpTrace.Exception(eException)
        ' As in the other table methods, the caller's connection is left as Fill found it, whether
        ' the call succeeds or throws.
        Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & eException.Message, eException)
      End Try
    End Using
  End Function
End Class
