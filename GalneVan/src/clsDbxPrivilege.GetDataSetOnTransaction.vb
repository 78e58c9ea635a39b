Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbxPrivilege

#Region "Get Data Set"

  ''' <summary>
  '''     Gets all the records from table "xPrivilege".
  ''' </summary>
  ''' <param name="scConnection">Sql Connection</param>
  ''' <param name="stTransaction">Sql Transaction</param>
  ''' <returns>DataSet containing all the records from table "xPrivilege".</returns>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                    ByVal stTransaction As SqlTransaction) As clsDsxPrivilege

    ' This wraps the whole body, so it is disposed on every exit path, including the rethrows
    ' below, and it receives each exception first.
    Using objPerformanceLogging As New TraceObject()
      ' The caller's connection is not opened or closed here. SqlDataAdapter.Fill opens a closed
      ' connection for the query and closes it again. When stTransaction is not Nothing, the
      ' connection must already be open and must own that transaction.
      Try
        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Const kstrSQL As String = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege]"

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------
        Using scmdCommand As New SqlCommand(kstrSQL, scConnection, stTransaction)

          ' Set timeout to 60 seconds
          scmdCommand.CommandTimeout = 60

          'Configure Data Adapter
          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

            ' A new dataset is created on every call, and the caller owns the returned instance.
            ' It holds no link to the connection, so disposing the adapter and command does not
            ' affect it.
            Dim dsDataSet As New clsDsxPrivilege()

            ' Fill data set with every record from "xPrivilege"
            sdaDataAdapter.Fill(dsDataSet, "xPrivilege")

            ' Returning from inside the Using blocks still disposes the adapter and the command.
            Return dsDataSet
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        ' This catch must stay ahead of the general one. It passes a thread abort up unwrapped, so
        ' it never becomes an ApplicationException.
        objPerformanceLogging.Exception(ex)
        ' Throw with no argument keeps the original stack trace.
        Throw
      Catch ex As Exception
        ' Every other failure, including the ApplicationExceptions thrown above, ends up here.
        objPerformanceLogging.Exception(ex)
        ' The original exception is kept as InnerException, and its message is appended after the
        ' method label.
        Throw New ApplicationException( _
            "clsDbxPrivilege.GetDataSet: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  '''     Gets all the records from table "xPrivilege".
  ''' </summary>
  ''' <param name="strOrderBy">SQL Order By clause.</param>
  ''' <param name="scConnection">Sql Connection</param>
  ''' <param name="stTransaction">Sql Transaction</param>
  ''' <returns>DataSet containing all the records from table "xPrivilege".</returns>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                        ByVal scConnection As SqlConnection, _
                                        ByVal stTransaction As SqlTransaction) As clsDsxPrivilege

    Using objPerformanceLogging As New TraceObject()
      ' The caller's connection is used as given. Fill opens it only if it is closed, and with a
      ' transaction it must already be open.
      Try
        ' Reject an Order By clause that could alter the statement
        If Not IsValidOrderByClause(strOrderBy) Then
          ' This throw is inside the Try, so the general catch wraps it. The caller sees an
          ' ApplicationException whose InnerException carries this message, and no SQL is sent.
          Throw New ApplicationException("Invalid Order By clause: " + strOrderBy)
        End If

        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Dim kstrSQL As String = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege]" + _
            If(String.IsNullOrWhiteSpace(strOrderBy), "", " ORDER BY " + strOrderBy)

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------
        Using scmdCommand As New SqlCommand(kstrSQL, scConnection, stTransaction)

          ' Set timeout to 60 seconds
          scmdCommand.CommandTimeout = 60

          'Configure Data Adapter
          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

            Dim dsDataSet As New clsDsxPrivilege()

            ' Fill data set with every record from "xPrivilege"
            sdaDataAdapter.Fill(dsDataSet, "xPrivilege")

            ' Rows are returned in the order set by strOrderBy.
            Return dsDataSet
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.GetDataSet: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  '''     Gets the specified records from table "xPrivilege".
  ''' </summary>
  ''' <param name="scConnection">Sql Connection</param>
  ''' <param name="stTransaction">Sql Transaction</param>
  ''' <param name="aspParams">SQL Parameters used to filter data.</param>
  ''' <returns>DataSet containing all the tables data from table "xPrivilege" with the specified filter(s) applied.</returns>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  ''' <list type="bullet">
  ''' <item>Leading '@' required in parameter name.</item>
  ''' <item>Multiple parameters will be combined with "AND".</item>
  ''' </list>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                    ByVal stTransaction As SqlTransaction, _
                                    ByVal ParamArray aspParams() As SqlParameter) As clsDsxPrivilege

    Using objPerformanceLogging As New TraceObject()
      ' The filter parameters go on the caller's connection and transaction, which are not opened
      ' or closed here.
      Try
        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Dim strSQL As String
        ' Holds one clause per parameter, in the order given. The same SqlParameter objects are
        ' added to the command below. ADO.NET lets a parameter belong to only one parameter
        ' collection at a time, and nothing here removes them after the fill.
        Dim alstrParamClauses As New List(Of String)

        strSQL = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege]"

        ' Construct SQL parameterised equality clauses for the SELECT
        For Each spmParam As SqlParameter In aspParams

          ' Throw an exception if the parameter name doesn't start with "@"
          If Not spmParam.ParameterName.StartsWith("@") Then
            ' This is checked before any SQL is sent, so one bad name rejects the whole call. The
            ' throw is inside the Try, so the caller gets it wrapped by the general catch below,
            ' with this exception as InnerException.
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spmParam.ParameterName)
          End If

          ' The parameter name is also the column name, so "@AccessID" gives "[AccessID] =
          ' @AccessID". The name must match a column exactly apart from the '@'. Only the name
          ' goes into the SQL text; the value is always sent as a parameter.
          alstrParamClauses.Add( _
              "[" & spmParam.ParameterName.Trim("@".ToCharArray()) & "] = " & _
              spmParam.ParameterName)
        Next

        ' With no parameters, no WHERE is added and every row in the table is returned.
        If alstrParamClauses.Count > 0 Then
          ' Clauses are joined with AND. Two parameters give "... WHERE [AccessID] = @AccessID AND
          ' [AccessIsActive] = @AccessIsActive".
          strSQL = strSQL & " WHERE " & Join(alstrParamClauses.ToArray(), " AND ")
        End If

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------
        Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set timeout to 60 seconds
          scmdCommand.CommandTimeout = 60
          ' Add paramters to command
          scmdCommand.Parameters.AddRange(aspParams)

          'Configure Data Adapter
          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

            Dim dsDataSet As New clsDsxPrivilege()

            ' Fill data set with every record from "xPrivilege"
            sdaDataAdapter.Fill(dsDataSet, "xPrivilege")

            Return dsDataSet
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.GetDataSet: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  '''     Gets the specified records from table "xPrivilege".
  ''' </summary>
  ''' <param name="strOrderBy">SQL Order By.</param>
  ''' <param name="scConnection">Sql Connection</param>
  ''' <param name="stTransaction">Sql Transaction</param>
  ''' <param name="aspParams">SQL Parameters used to filter data.</param>
  ''' <returns>DataSet containing all the tables data from table "xPrivilege" with the specified filter(s) applied.</returns>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  ''' <list type="bullet">
  ''' <item>Leading '@' required in parameter name.</item>
  ''' <item>Multiple parameters will be combined with "AND".</item>
  ''' </list>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                        ByVal scConnection As SqlConnection, _
                                        ByVal stTransaction As SqlTransaction, _
                                        ByVal ParamArray aspParams() As SqlParameter) As clsDsxPrivilege

    Using objPerformanceLogging As New TraceObject()
      ' The WHERE clause is built first and the ORDER BY is appended after it, so the SQL keeps
      ' its required clause order.
      Try
        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Dim strSQL As String
        Dim alstrParamClauses As New List(Of String)

        strSQL = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege]"

        ' Construct SQL parameterised equality clauses for the SELECT
        For Each spmParam As SqlParameter In aspParams

          ' Throw an exception if the parameter name doesn't start with "@"
          If Not spmParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spmParam.ParameterName)
          End If

          ' "@Name" becomes "[Name] = @Name", so each parameter name must match a column apart
          ' from the '@'.
          alstrParamClauses.Add( _
              "[" & spmParam.ParameterName.Trim("@".ToCharArray()) & "] = " & _
              spmParam.ParameterName)
        Next

        If alstrParamClauses.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(alstrParamClauses.ToArray(), " AND ")
        End If

        ' Reject an Order By clause that could alter the statement
        If Not IsValidOrderByClause(strOrderBy) Then
          ' This runs after the WHERE is built, so a bad parameter name is reported before a bad
          ' ORDER BY. In both cases nothing is sent to the server.
          Throw New ApplicationException("Invalid Order By clause: " + strOrderBy)
        End If

        ' strOrderBy is the only caller text put into the SQL without a parameter, so the check
        ' above must stay directly before this line. ORDER BY has to follow any WHERE, so it is
        ' appended last.
        If Not String.IsNullOrWhiteSpace(strOrderBy) Then strSQL = strSQL & " ORDER BY " & strOrderBy

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------
        Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set timeout to 60 seconds
          scmdCommand.CommandTimeout = 60
          ' Add paramters to command
          scmdCommand.Parameters.AddRange(aspParams)

          'Configure Data Adapter
          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

            Dim dsDataSet As New clsDsxPrivilege()

            ' Fill data set with every record from "xPrivilege"
            sdaDataAdapter.Fill(dsDataSet, "xPrivilege")

            Return dsDataSet
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.GetDataSet: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  '''     Gets all records with LIKE filtering from table "xPrivilege".
  ''' </summary>
  ''' <param name="scConnection">Sql Connection</param>
  ''' <param name="stTransaction">Sql Transaction</param>
  ''' <param name="aspParams">SQL Parameters used to filter data</param>
  ''' <returns>DataSet of records from table "xPrivilege" with the specified filters applied.</returns>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  ''' <remarks>
  ''' <para>Ensure parameter is of type string and append wildcard character '%' for LIKE filtering.</para>
  ''' <para>Example: General.GetXXDataSetLike(sc, st, General.ParamString("@Column1", "A%"))</para>
  ''' <list type="bullet">
  ''' <item>Leading '@' required in parameter name.</item>
  ''' <item>Multiple parameters will be combined with "AND".</item>
  ''' </list>
  ''' </remarks>
  Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, _
                                        ByVal stTransaction As SqlTransaction, _
                                        ByVal ParamArray aspParams() As SqlParameter) As clsDsxPrivilege

    Using objPerformanceLogging As New TraceObject()
      ' This is the same as GetDataSet with parameters, except that String values are matched with
      ' LIKE.
      Try
        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Dim strSQL As String
        Dim alstrParamClauses As New List(Of String)

        strSQL = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege]"

        ' Construct SQL parameterised equality clauses for the SELECT
        For Each spmParam As SqlParameter In aspParams

          ' Throw an exception if the parameter name doesn't start with "@"
          If Not spmParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spmParam.ParameterName)
          End If

          ' Only a String value becomes a LIKE test, so the caller must supply the wildcards. For
          ' example "A%" matches every value that starts with A. A string with no wildcards still
          ' goes through LIKE, where '%', '_' and '[' inside the value act as pattern characters.
          If TypeOf spmParam.Value Is String Then
            alstrParamClauses.Add( _
                "[" & spmParam.ParameterName.Trim("@".ToCharArray()) & "] LIKE " & _
                spmParam.ParameterName)
          Else
            ' Any value that is not a String, such as a Guid, Boolean, number or DBNull, is
            ' compared with '='.
            alstrParamClauses.Add( _
                "[" & spmParam.ParameterName.Trim("@".ToCharArray()) & "] = " & _
                spmParam.ParameterName)
          End If
        Next

        If alstrParamClauses.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(alstrParamClauses.ToArray(), " AND ")
        End If

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------
        Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set timeout to 60 seconds
          scmdCommand.CommandTimeout = 60
          ' Add paramters to command
          scmdCommand.Parameters.AddRange(aspParams)

          'Configure Data Adapter
          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

            Dim dsDataSet As New clsDsxPrivilege()

            ' Fill data set
            sdaDataAdapter.Fill(dsDataSet, "xPrivilege")

            Return dsDataSet
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.GetDataSet: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  '''     Gets all records with LIKE filtering from table "xPrivilege".
  ''' </summary>
  ''' <param name="strOrderBy">SQL Order By.</param>
  ''' <param name="scConnection">Sql Connection</param>
  ''' <param name="stTransaction">Sql Transaction</param>
  ''' <param name="aspParams">SQL Parameters used to filter data</param>
  ''' <returns>DataSet of records from table "xPrivilege" with the specified filters applied</returns>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  ''' <remarks>
  ''' <para>Ensure parameter is of type string and append wildcard character '%' for LIKE filtering.</para>
  ''' <para>Example: General.GetXXDataSetLike(sc, st, General.ParamString("@Column1", "A%"))</para>
  ''' <list type="bullet">
  ''' <item>Leading '@' required in parameter name.</item>
  ''' <item>Multiple parameters will be combined with "AND".</item>
  ''' </list>
  ''' </remarks>
  Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
                                            ByVal scConnection As SqlConnection, _
                                            ByVal stTransaction As SqlTransaction, _
                                            ByVal ParamArray aspParams() As SqlParameter) As clsDsxPrivilege

    Using objPerformanceLogging As New TraceObject()
      ' This is the same as GetDataSetLike, with an ORDER BY added after the WHERE clause.
      Try
        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Dim strSQL As String
        Dim alstrParamClauses As New List(Of String)

        strSQL = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege]"

        ' Construct SQL parameterised equality clauses for the SELECT
        For Each spmParam As SqlParameter In aspParams

          ' Throw an exception if the parameter name doesn't start with "@"
          If Not spmParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spmParam.ParameterName)
          End If

          ' A String value gives a LIKE test and any other type gives '=', the same as in
          ' GetDataSetLike.
          If TypeOf spmParam.Value Is String Then
            alstrParamClauses.Add( _
                "[" & spmParam.ParameterName.Trim("@".ToCharArray()) & "] LIKE " & _
                spmParam.ParameterName)
          Else
            alstrParamClauses.Add( _
                "[" & spmParam.ParameterName.Trim("@".ToCharArray()) & "] = " & _
                spmParam.ParameterName)
          End If
        Next

        If alstrParamClauses.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(alstrParamClauses.ToArray(), " AND ")
        End If

        ' Reject an Order By clause that could alter the statement
        If Not IsValidOrderByClause(strOrderBy) Then
          ' This is checked after the WHERE is built and before the command is created, so a
          ' rejected clause sends nothing to the server.
          Throw New ApplicationException("Invalid Order By clause: " + strOrderBy)
        End If

        ' strOrderBy is the only text added to the SQL without a parameter. It depends on the
        ' check directly above.
        If Not String.IsNullOrWhiteSpace(strOrderBy) Then strSQL = strSQL & " ORDER BY " & strOrderBy

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------
        Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set timeout to 60 seconds
          scmdCommand.CommandTimeout = 60
          ' Add paramters to command
          scmdCommand.Parameters.AddRange(aspParams)

          'Configure Data Adapter
          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

            Dim dsDataSet As New clsDsxPrivilege()

            ' Fill data set
            sdaDataAdapter.Fill(dsDataSet, "xPrivilege")

            Return dsDataSet
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.GetDataSet: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  '''     Gets one record from table "xPrivilege" based on then record's primary key.
  ''' </summary>
  ''' <param name="scConnection">Sql Connection</param>
  ''' <param name="stTransaction">Sql Transaction</param>
  ''' <returns>DataSet of one row from table "xPrivilege" containing the specified record.</returns>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                    ByVal stTransaction As SqlTransaction, _
                                    ByVal guidPrivilegeID As Guid) As clsDsxPrivilege

    ' The key is always sent as a parameter. AddWithValue infers a uniqueidentifier type from the
    ' Guid.
    Using objPerformanceLogging As New TraceObject()
      Try
        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Const kstrSQL As String = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege] " + _
            "WHERE [PrivilegeID] = @PrivilegeID"

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------        
        Using scmdCommand As New SqlCommand(kstrSQL, scConnection, stTransaction)

          ' Set timeout to 60 seconds
          scmdCommand.CommandTimeout = 60
          ' Add parameters to command           
          scmdCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)

          'Configure Data Adapter
          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

            ' The dataset has zero rows when no record has this key.
            Dim dsDataSet As New clsDsxPrivilege()

            ' Fill data set with specified row fromt "xPrivilege"
            sdaDataAdapter.Fill(dsDataSet, "xPrivilege")

            Return dsDataSet
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.GetDataSet: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  '''     Gets one record from table "xPrivilege" based on then record's primary key.
  ''' </summary>
  ''' <param name="scConnection">Sql Connection</param>
  ''' <param name="stTransaction">Sql Transaction</param>
  ''' <returns>DataSet of one row from table "xPrivilege" containing the specified record.</returns>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
                                   ByVal stTransaction As SqlTransaction, _
                                   ByVal guidPrivilegeID As Guid) As clsDsxPrivilege

    ' This runs the same query as GetDataSet with a Guid and differs only in the label on its
    ' error message.
    Using objPerformanceLogging As New TraceObject()
      Try
        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Const kstrSQL As String = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege] " + _
            "WHERE [PrivilegeID] = @PrivilegeID"

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------        
        Using scmdCommand As New SqlCommand(kstrSQL, scConnection, stTransaction)

          ' Set timeout to 60 seconds
          scmdCommand.CommandTimeout = 60
          ' Add parameters to command           
          scmdCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)

          'Configure Data Adapter
          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

            ' The dataset is empty when no record has this key, and it is returned without an
            ' exception.
            Dim dsDataSet As New clsDsxPrivilege()

            ' Fill data set with specified row fromt "xPrivilege"
            sdaDataAdapter.Fill(dsDataSet, "xPrivilege")

            Return dsDataSet
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.GetRecord: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  '''     Gets one record from table "xPrivilege" based on a specified WHERE clause.
  ''' </summary>
  ''' <param name="scConnection">Sql Connection</param>
  ''' <param name="stTransaction">Sql Transaction</param>
  ''' <returns>DataSet of one row from table "xPrivilege" containing the specified record.</returns>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  ''' <list type="bullet">
  ''' <item>Leading '@' required in parameter name.</item>
  ''' <item>Multiple parameters will be combined with "AND".</item>
  ''' </list>
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
                                   ByVal stTransaction As SqlTransaction, _
                                   ByVal ParamArray aspParams() As SqlParameter) As clsDsxPrivilege

    Using objPerformanceLogging As New TraceObject()
      ' Each parameter becomes an equality test, and the tests are joined with AND.
      Try
        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Dim strSQL As String
        Dim alstrParamClauses As New List(Of String)

        strSQL = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege]"

        ' Construct SQL parameterised equality clauses for the SELECT
        For Each spmParam As SqlParameter In aspParams

          ' Throw an exception if the parameter name doesn't start with "@"
          If Not spmParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spmParam.ParameterName)
          End If

          alstrParamClauses.Add( _
              "[" & spmParam.ParameterName.Trim("@".ToCharArray()) & "] = " & _
              spmParam.ParameterName)
        Next

        ' Nothing limits the result to one row. With no parameters the whole table is returned,
        ' and a filter on a non-unique column returns every match.
        If alstrParamClauses.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(alstrParamClauses.ToArray(), " AND ")
        End If

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------
        Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set timeout to 60 seconds
          scmdCommand.CommandTimeout = 60
          ' Add paramters to command
          scmdCommand.Parameters.AddRange(aspParams)

          'Configure Data Adapter
          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

            Dim dsDataSet As New clsDsxPrivilege()

            ' Fill data set with the matching records from "xPrivilege"
            sdaDataAdapter.Fill(dsDataSet, "xPrivilege")

            Return dsDataSet
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.GetRecord: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  '''     Gets one record from table "xPrivilege" based on a specified WHERE clause, using LIKE comparisons.
  ''' </summary>
  ''' <param name="scConnection">Sql Connection</param>
  ''' <param name="stTransaction">Sql Transaction</param>
  ''' <returns>DataSet of one row from table "xPrivilege" containing the specified record.</returns>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  ''' <remarks>
  ''' <para>Ensure parameter is of type string and append wildcard character '%' for LIKE filtering.</para>
  ''' <para>Example: General.GetXXDataSetLike(sc, st, General.ParamString("@Column1", "A%"))</para>
  ''' <list type="bullet">
  ''' <item>Leading '@' required in parameter name.</item>
  ''' <item>Multiple parameters will be combined with "AND".</item>
  ''' </list>
  ''' </remarks>
  Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
                                       ByVal stTransaction As SqlTransaction, _
                                       ByVal ParamArray aspParams() As SqlParameter) As clsDsxPrivilege

    Using objPerformanceLogging As New TraceObject()
      ' Each String value becomes a LIKE test and any other value an equality test, all joined
      ' with AND.
      Try
        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Dim strSQL As String
        Dim alstrParamClauses As New List(Of String)

        strSQL = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege]"

        ' Construct SQL parameterised equality clauses for the SELECT
        For Each spmParam As SqlParameter In aspParams

          ' Throw an exception if the parameter name doesn't start with "@"
          If Not spmParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spmParam.ParameterName)
          End If

          ' A String value gives a LIKE test and any other type gives '='. The caller supplies any
          ' '%' or '_' wildcards.
          If TypeOf spmParam.Value Is String Then
            alstrParamClauses.Add( _
                "[" & spmParam.ParameterName.Trim("@".ToCharArray()) & "] LIKE " & _
                spmParam.ParameterName)
          Else
            alstrParamClauses.Add( _
                "[" & spmParam.ParameterName.Trim("@".ToCharArray()) & "] = " & _
                spmParam.ParameterName)
          End If
        Next

        ' Nothing limits the result to one row here. A broad pattern such as "%" returns every row
        ' it matches.
        If alstrParamClauses.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(alstrParamClauses.ToArray(), " AND ")
        End If

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------
        Using scmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)

          ' Set timeout to 60 seconds
          scmdCommand.CommandTimeout = 60
          ' Add paramters to command
          scmdCommand.Parameters.AddRange(aspParams)

          'Configure Data Adapter
          Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

            Dim dsDataSet As New clsDsxPrivilege()

            ' Fill data set with the matching records from "xPrivilege"
            sdaDataAdapter.Fill(dsDataSet, "xPrivilege")

            Return dsDataSet
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.GetRecord: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Function

#End Region

#Region "Fill Data Set"

  ''' <summary>
  '''     Fills the specified DataSet (typed or untyped) with all records from table "xPrivilege".
  ''' </summary>
  ''' <param name="dsDataSet">DataSet used to fill with data.</param>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

    ' Unlike the GetDataSet methods, this opens its own connection from g_strConnectionString, so
    ' the read runs outside any transaction the caller holds.
    Using objPerformanceLogging As New TraceObject()
      ' Rows are added to the "xPrivilege" table of the passed dataset, and the table is created
      ' if it does not exist. When that table has a primary key, rows with a key already present
      ' are updated instead of added again.
      Try
        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Const kstrSQL As String = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege]"

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------
        Using scConnection As New SqlConnection(g_strConnectionString)

          ' Open connection
          scConnection.Open()

          ' Create command
          Using scmdCommand As New SqlCommand(kstrSQL, scConnection)

            ' Set timeout to 60 seconds
            scmdCommand.CommandTimeout = 60

            'Configure Data Adapter
            Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

              ' Fill data set
              sdaDataAdapter.Fill(dsDataSet, "xPrivilege")
            End Using
          End Using

          ' This is reached only when the fill succeeds. On an exception, the Using block still
          ' closes and disposes the connection.
          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.Fill: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Sub
  ''' <summary>
  '''     Fills the specified DataSet (typed or untyped) with all records from table "xPrivilege".
  ''' </summary>
  ''' <param name="dsDataSet">DataSet used to fill with data.</param>
  ''' <param name="strOrderBy">SQL Order By clause.</param>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                             ByVal strOrderBy As String)

    ' This uses its own connection from g_strConnectionString, so it is not part of any caller
    ' transaction.
    Using objPerformanceLogging As New TraceObject()
      Try
        ' Reject an Order By clause that could alter the statement
        If Not IsValidOrderByClause(strOrderBy) Then
          ' The clause is checked before the connection is opened, so a rejected clause costs no
          ' round trip to the server. The general catch below wraps this exception.
          Throw New ApplicationException("Invalid Order By clause: " + strOrderBy)
        End If

        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Dim kstrSQL As String = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege]" + _
            If(String.IsNullOrWhiteSpace(strOrderBy), "", " ORDER BY " + strOrderBy)

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------
        Using scConnection As New SqlConnection(g_strConnectionString)

          ' Open connection
          scConnection.Open()

          ' Create command
          Using scmdCommand As New SqlCommand(kstrSQL, scConnection)

            ' Set timeout to 60 seconds
            scmdCommand.CommandTimeout = 60

            'Configure Data Adapter
            Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

              ' Fill data set
              sdaDataAdapter.Fill(dsDataSet, "xPrivilege")
            End Using
          End Using

          ' This is reached only on success. The Using block closes the connection on every path.
          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.Fill: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Sub
  ''' <summary>
  '''     Fills the specified DataSet (typed or untyped) with all records from table "xPrivilege".
  ''' </summary>
  ''' <param name="dsDataSet">DataSet to fill.</param>
  ''' <param name="aspParams">SQL Parameters used to filter data.</param>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  ''' <list type="bullet">
  ''' <item>Leading '@' required in parameter name.</item>
  ''' <item>Multiple parameters will be combined with "AND".</item>
  ''' </list>
  Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                         ByVal ParamArray aspParams() As SqlParameter)

    ' This uses its own connection and adds the matching rows into the caller's dataset. Rows
    ' already present are updated only if the table has a primary key.
    Using objPerformanceLogging As New TraceObject()
      Try
        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Dim strSQL As String
        Dim alstrParamClauses As New List(Of String)

        strSQL = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege]"

        ' Construct SQL parameterised equality clauses for the SELECT
        For Each spmParam As SqlParameter In aspParams

          ' Throw an exception if the parameter name doesn't start with "@"
          If Not spmParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spmParam.ParameterName)
          End If

          ' Each parameter name without its '@' must match a column name, because it is written
          ' into the SQL as "[Name] = @Name".
          alstrParamClauses.Add( _
              "[" & spmParam.ParameterName.Trim("@".ToCharArray()) & "] = " & _
              spmParam.ParameterName)
        Next

        ' With no parameters, this fills every row, the same as Fill without a filter.
        If alstrParamClauses.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(alstrParamClauses.ToArray(), " AND ")
        End If

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------
        Using scConnection As New SqlConnection(g_strConnectionString)

          ' Open connection
          scConnection.Open()

          ' Create command and add parameters
          Using scmdCommand As New SqlCommand(strSQL, scConnection)

            ' Set timeout to 60 seconds
            scmdCommand.CommandTimeout = 60
            ' Add parameters to command           
            scmdCommand.Parameters.AddRange(aspParams)

            'Configure Data Adapter
            Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

              ' Fill data set
              sdaDataAdapter.Fill(dsDataSet, "xPrivilege")
            End Using
          End Using

          ' This is reached only on success. On failure, the Using block closes the connection.
          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.Fill: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Sub
  ''' <summary>
  '''     Fills the specified DataSet (typed or untyped) with all records from table "xPrivilege".
  ''' </summary>
  ''' <param name="dsDataSet">DataSet to fill.</param>
  ''' <param name="strOrderBy">SQL Order By clause.</param>
  ''' <param name="aspParams">SQL Parameters used to filter data.</param>
  ''' <exception cref="ApplicationException">Application generated exception, containing useful information.</exception>
  ''' <list type="bullet">
  ''' <item>Leading '@' required in parameter name.</item>
  ''' <item>Multiple parameters will be combined with "AND".</item>
  ''' </list>
  Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                             ByVal strOrderBy As String, _
                             ByVal ParamArray aspParams() As SqlParameter)

    Using objPerformanceLogging As New TraceObject()
      ' This uses its own connection from g_strConnectionString, not a caller transaction.
      Try
        '------------------------------------------------------------
        ' Create SQL statement
        '------------------------------------------------------------
        Dim strSQL As String
        Dim alstrParamClauses As New List(Of String)

        strSQL = _
            "SELECT " + _
                "[PrivilegeID], " + _
                "[AccessID], " + _
                "[AccessDescription], " + _
                "[AccessInsert], " + _
                "[AccessUpdate], " + _
                "[AccessDelete], " + _
                "[AccessView], " + _
                "[AccessIsActive] " + _
            "FROM [xPrivilege]"

        ' Construct SQL parameterised equality clauses for the SELECT
        For Each spmParam As SqlParameter In aspParams

          ' Throw an exception if the parameter name doesn't start with "@"
          If Not spmParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spmParam.ParameterName)
          End If

          alstrParamClauses.Add( _
              "[" & spmParam.ParameterName.Trim("@".ToCharArray()) & "] = " & _
              spmParam.ParameterName)
        Next

        ' With no parameters the WHERE is left out, and only the ORDER BY is added.
        If alstrParamClauses.Count > 0 Then
          strSQL = strSQL & " WHERE " & Join(alstrParamClauses.ToArray(), " AND ")
        End If

        ' Reject an Order By clause that could alter the statement
        If Not IsValidOrderByClause(strOrderBy) Then
          ' The check runs after the parameter names are checked and before the connection is
          ' opened. The general catch below wraps this exception.
          Throw New ApplicationException("Invalid Order By clause: " + strOrderBy)
        End If

        ' strOrderBy is appended without a parameter, so it depends on the check directly above.
        If Not String.IsNullOrWhiteSpace(strOrderBy) Then strSQL = strSQL & " ORDER BY " & strOrderBy

        '------------------------------------------------------------
        ' Create connection and command and then execute SQL command 
        '------------------------------------------------------------
        Using scConnection As New SqlConnection(g_strConnectionString)

          ' Open connection
          scConnection.Open()

          ' Create command and add parameters
          Using scmdCommand As New SqlCommand(strSQL, scConnection)

            ' Set timeout to 60 seconds
            scmdCommand.CommandTimeout = 60
            ' Add parameters to command           
            scmdCommand.Parameters.AddRange(aspParams)

            'Configure Data Adapter
            Using sdaDataAdapter As New SqlDataAdapter(scmdCommand)

              ' Fill data set
              sdaDataAdapter.Fill(dsDataSet, "xPrivilege")
            End Using
          End Using

          ' This is reached only on success. The Using block closes the connection on every path.
          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        objPerformanceLogging.Exception(ex)
        Throw
      Catch ex As Exception
        objPerformanceLogging.Exception(ex)
        Throw New ApplicationException( _
            "clsDbxPrivilege.Fill: " + _
            "Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

#End Region

  ''' <summary>
  '''     Checks that an Order By clause holds only column names, brackets, commas, dots and sort keywords.
  ''' </summary>
  Private Shared Function IsValidOrderByClause(ByVal strOrderBy As String) As Boolean
    ' Nothing is accepted before the pattern runs, because Regex.IsMatch throws on a null input.
    ' Nothing, an empty or a blank string leaves the ORDER BY out.
    If strOrderBy Is Nothing Then
      Return True
    End If
    ' The whole string must be comma-separated column names, each plain or in square
    ' brackets, optionally dotted, and each optionally followed by ASC or DESC. For example
    ' "[AccessID] DESC, AccessDescription" passes, but extra words, a semicolon, quote, dash or
    ' parenthesis fail. That keeps other statements, comments, string literals and function calls
    ' out of the statement.
    Const kstrColumn As String = "(\[[\w\s]+\]|\w+)(\.(\[[\w\s]+\]|\w+))*(\s+(ASC|DESC))?"
    Return Regex.IsMatch(strOrderBy, "^\s*(" & kstrColumn & "\s*(,\s*" & kstrColumn & "\s*)*)?$", RegexOptions.IgnoreCase)
  End Function

End Class
