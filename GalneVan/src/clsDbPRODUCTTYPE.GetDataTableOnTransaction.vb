' Reads rows of the PRODUCTTYPE table through a connection and transaction that the caller
' supplies, and returns them either as a typed table (clsDtPRODUCTTYPE) or as a typed data set
' (clsDsPRODUCTTYPE) filled under the table name "PRODUCTTYPE". Every method builds the same
' five-column SELECT. Depending on the method, it then adds a WHERE clause, either taken from the
' names of the SqlParameter objects passed in or fixed on fldProductTypeID, and may append ORDER
' BY text from the caller. Each method then fills its result through an SqlDataAdapter with a
' five-second command timeout. Every method runs inside a TraceObject, reports any exception to
' it, rethrows thread aborts unchanged and wraps every other error in an ApplicationException that
' keeps the original as its inner exception. The methods share no state, and each call creates and
' disposes its own command and adapter.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCTTYPE

  ''' <summary>
  ''' Returns the rows whose columns equal the given parameter values, sorted by strOrderBy. Each
  ''' parameter's name, without its "@", must be a PRODUCTTYPE column name.
  ''' </summary>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPRODUCTTYPE
    ' The TraceObject is disposed on every exit from the method: a normal return, a rethrown abort
    ' or a wrapped exception.
    Using clsPerformance As New TraceObject
      Try
        Dim thisParam As SqlParameter
        Dim alsWhere As New  List(Of String)

        Dim strSQL As String
        ' The columns are listed explicitly so the result carries exactly these five fields; Fill
        ' maps them onto the typed table's columns by name.
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"

        ' With no parameters the loop adds nothing, no WHERE clause is written, and every row of
        ' the table comes back.
        For Each thisParam In aspParams
          ' A bad name raises an error before any SQL is sent. The general Catch below then wraps
          ' it again, so the caller sees the retrieval message with this text inside it.
          If (Not thisParam.ParameterName.StartsWith("@")) Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & thisParam.ParameterName)
          Else
            ' Trim strips "@" from both ends of the name. For example, a parameter
            ' "@fldProductTypeActive" becomes the condition "[fldProductTypeActive] =
            ' @fldProductTypeActive", which still refers to the same parameter object.
            alsWhere.Add("[" & thisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & thisParam.ParameterName)
          End If
        Next

        ' Conditions are combined with AND. Two parameters give "WHERE [a] = @a AND [b] = @b", so
        ' a row must match all of them.
        If (alsWhere.Count > 0) Then strSQL &= " WHERE " & Join(alsWhere.ToArray, " AND ")
        ' strOrderBy is inserted verbatim after the WHERE clause, for example
        ' "[fldProductTypeOrder], [fldProductTypeDescription]". An empty string leaves a bare
        ' ORDER BY, which the server rejects as a syntax error; that error is wrapped by the Catch
        ' below.
        strSQL &= " ORDER BY " & strOrderBy

        ' The command is enlisted in stTransaction because SqlClient refuses to run a command on a
        ' connection that has an open local transaction unless the command carries that
        ' transaction. Nothing is accepted when no transaction is open.
        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          ' The timeout is in seconds. A query that runs longer raises an SqlException, which ends
          ' in the wrapped ApplicationException.
          cmdTemp.CommandTimeout = 5
          ' The placeholders written into the WHERE clause are resolved against these same
          ' parameter objects. SqlClient does not let a parameter belong to two commands'
          ' collections, so a caller cannot pass the same SqlParameter instances to a second call.
          cmdTemp.Parameters.AddRange(aspParams)

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dtTemp As New clsDtPRODUCTTYPE

            ' Fill opens the connection itself if it is closed and closes it again afterwards; an
            ' already open connection is left open. The filled table stays valid after the adapter
            ' and command are disposed.
            daTemp.Fill(dtTemp)

            Return dtTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        ' This handler must stay ahead of the general Catch. Otherwise a thread abort would be
        ' wrapped like an ordinary error instead of propagating as it is.
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        ' The original exception is kept as InnerException, and its message is appended to the
        ' method and table prefix.
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Like GetDataTableSort, except that string-valued parameters are compared with LIKE, and no
  ''' ORDER BY is added.
  ''' </summary>
  Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPRODUCTTYPE
    Using clsPerformance As New TraceObject
      Try
        Dim thisParam As SqlParameter
        Dim alsWhere As New  List(Of String)

        Dim strSQL As String
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"

        For Each thisParam In aspParams
          If (Not thisParam.ParameterName.StartsWith("@")) Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & thisParam.ParameterName)
          Else
            ' The operator depends on the runtime type of each parameter's Value, not on its
            ' declared SqlDbType.
            If (TypeOf (thisParam.Value) Is String) Then
              ' Any wildcards come from the value itself. For example,
              ' "@fldProductTypeDescription" with value "Sub%" matches descriptions starting with
              ' "Sub", while a value without % or _ behaves like an exact match.
              alsWhere.Add("[" & thisParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & thisParam.ParameterName)
            Else
              ' Numbers, booleans and other non-string values keep exact equality, as in the
              ' non-Like methods.
              alsWhere.Add("[" & thisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & thisParam.ParameterName)
            End If
          End If
        Next

        ' Without ORDER BY, SQL Server returns rows in no guaranteed order.
        If (alsWhere.Count > 0) Then strSQL &= " WHERE " & Join(alsWhere.ToArray, " AND ")

        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdTemp.CommandTimeout = 5
          cmdTemp.Parameters.AddRange(aspParams)

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dtTemp As New clsDtPRODUCTTYPE

            daTemp.Fill(dtTemp)

            Return dtTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Combines the LIKE rule for string values with the caller's ORDER BY text, which is appended
  ''' after the WHERE clause.
  ''' </summary>
  Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPRODUCTTYPE
    Using clsPerformance As New TraceObject
      Try
        Dim thisParam As SqlParameter
        Dim alsWhere As New  List(Of String)

        Dim strSQL As String
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"

        For Each thisParam In aspParams
          If (Not thisParam.ParameterName.StartsWith("@")) Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & thisParam.ParameterName)
          Else
            If (TypeOf (thisParam.Value) Is String) Then
              alsWhere.Add("[" & thisParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & thisParam.ParameterName)
            Else
              alsWhere.Add("[" & thisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & thisParam.ParameterName)
            End If
          End If
        Next

        If (alsWhere.Count > 0) Then strSQL &= " WHERE " & Join(alsWhere.ToArray, " AND ")
        strSQL &= " ORDER BY " & strOrderBy

        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdTemp.CommandTimeout = 5
          cmdTemp.Parameters.AddRange(aspParams)

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dtTemp As New clsDtPRODUCTTYPE

            daTemp.Fill(dtTemp)

            Return dtTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns the rows whose fldProductTypeID equals the given value; the table is empty when no row
  ''' matches.
  ''' </summary>
  Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intfldProductTypeID As Integer) As clsDtPRODUCTTYPE
    Using clsPerformance As New TraceObject
      Try
        Dim strSQL As String
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"
        ' The placeholder name here must match the name given to AddWithValue below.
        strSQL &= " WHERE [fldProductTypeID] = @fldProductTypeID"

        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdTemp.CommandTimeout = 5

          ' AddWithValue infers the SQL type from the .NET Integer, so the key is sent as int.
          cmdTemp.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dtTemp As New clsDtPRODUCTTYPE

            daTemp.Fill(dtTemp)

            Return dtTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Fixed key filter plus caller-supplied sort. A call that passes an Integer as the fourth
  ''' argument resolves to this overload rather than the ParamArray one.
  ''' </summary>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intfldProductTypeID As Integer) As clsDtPRODUCTTYPE
    Using clsPerformance As New TraceObject
      Try
        Dim strSQL As String
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"
        strSQL &= " WHERE [fldProductTypeID] = @fldProductTypeID"
        ' The sort text follows the fixed WHERE clause verbatim, under the same rule as the other
        ' sorted methods.
        strSQL &= " ORDER BY " & strOrderBy

        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdTemp.CommandTimeout = 5
          cmdTemp.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dtTemp As New clsDtPRODUCTTYPE

            daTemp.Fill(dtTemp)

            Return dtTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function


  ''' <summary>
  ''' Returns every row of PRODUCTTYPE in a typed data set.
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPRODUCTTYPE
    Using clsPerformance As New TraceObject
      Try
        Dim strSQL As String
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"

        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdTemp.CommandTimeout = 5

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dsTemp As New clsDsPRODUCTTYPE

            ' Passing the table name makes Fill load the rows into the data set table named
            ' "PRODUCTTYPE"; if no table of that name exists, Fill creates one.
            daTemp.Fill(dsTemp, "PRODUCTTYPE")

            Return dsTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns every row, ordered by the verbatim strOrderBy text.
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPRODUCTTYPE
    Using clsPerformance As New TraceObject
      Try
        Dim strSQL As String
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"
        strSQL &= " ORDER BY " & strOrderBy

        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdTemp.CommandTimeout = 5

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dsTemp As New clsDsPRODUCTTYPE

            daTemp.Fill(dsTemp, "PRODUCTTYPE")

            Return dsTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function


  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
    Using clsPerformance As New TraceObject
      Try
        Dim thisParam As SqlParameter
        Dim alsWhere As New  List(Of String)

        Dim strSQL As String
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"

        For Each thisParam In aspParams
          If (Not thisParam.ParameterName.StartsWith("@")) Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & thisParam.ParameterName)
          Else
            alsWhere.Add("[" & thisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & thisParam.ParameterName)
          End If
        Next

        If (alsWhere.Count > 0) Then strSQL &= " WHERE " & Join(alsWhere.ToArray, " AND ")

        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdTemp.CommandTimeout = 5
          cmdTemp.Parameters.AddRange(aspParams)

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dsTemp As New clsDsPRODUCTTYPE

            daTemp.Fill(dsTemp, "PRODUCTTYPE")

            Return dsTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Data-set form of the equality filter, with strOrderBy appended after the WHERE clause.
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
    Using clsPerformance As New TraceObject
      Try
        Dim thisParam As SqlParameter
        Dim alsWhere As New  List(Of String)

        Dim strSQL As String
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"

        For Each thisParam In aspParams
          If (Not thisParam.ParameterName.StartsWith("@")) Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & thisParam.ParameterName)
          Else
            alsWhere.Add("[" & thisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & thisParam.ParameterName)
          End If
        Next

        If (alsWhere.Count > 0) Then strSQL &= " WHERE " & Join(alsWhere.ToArray, " AND ")
        strSQL &= " ORDER BY " & strOrderBy

        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdTemp.CommandTimeout = 5
          cmdTemp.Parameters.AddRange(aspParams)

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dsTemp As New clsDsPRODUCTTYPE

            daTemp.Fill(dsTemp, "PRODUCTTYPE")

            Return dsTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Data-set form of the LIKE filter: string values use LIKE and every other value uses "=".
  ''' </summary>
  Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
    Using clsPerformance As New TraceObject
      Try
        Dim thisParam As SqlParameter
        Dim alsWhere As New  List(Of String)

        Dim strSQL As String
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"

        For Each thisParam In aspParams
          If (Not thisParam.ParameterName.StartsWith("@")) Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & thisParam.ParameterName)
          Else
            If (TypeOf (thisParam.Value) Is String) Then
              alsWhere.Add("[" & thisParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & thisParam.ParameterName)
            Else
              alsWhere.Add("[" & thisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & thisParam.ParameterName)
            End If
          End If
        Next

        If (alsWhere.Count > 0) Then strSQL &= " WHERE " & Join(alsWhere.ToArray, " AND ")

        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdTemp.CommandTimeout = 5
          cmdTemp.Parameters.AddRange(aspParams)

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dsTemp As New clsDsPRODUCTTYPE

            daTemp.Fill(dsTemp, "PRODUCTTYPE")

            Return dsTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Data-set form of the LIKE filter, with the caller's sort appended.
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCTTYPE
    Using clsPerformance As New TraceObject
      Try
        Dim thisParam As SqlParameter
        Dim alsWhere As New  List(Of String)

        Dim strSQL As String
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"

        For Each thisParam In aspParams
          If (Not thisParam.ParameterName.StartsWith("@")) Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & thisParam.ParameterName)
          Else
            If (TypeOf (thisParam.Value) Is String) Then
              alsWhere.Add("[" & thisParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & thisParam.ParameterName)
            Else
              alsWhere.Add("[" & thisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & thisParam.ParameterName)
            End If
          End If
        Next

        If (alsWhere.Count > 0) Then strSQL &= " WHERE " & Join(alsWhere.ToArray, " AND ")
        strSQL &= " ORDER BY " & strOrderBy

        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdTemp.CommandTimeout = 5
          cmdTemp.Parameters.AddRange(aspParams)

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dsTemp As New clsDsPRODUCTTYPE

            daTemp.Fill(dsTemp, "PRODUCTTYPE")

            Return dsTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Returns a typed data set holding the rows whose fldProductTypeID equals the given value,
  ''' filled under the table name "PRODUCTTYPE".
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intfldProductTypeID As Integer) As clsDsPRODUCTTYPE
    Using clsPerformance As New TraceObject
      Try
        Dim strSQL As String
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"
        strSQL &= " WHERE [fldProductTypeID] = @fldProductTypeID"

        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdTemp.CommandTimeout = 5
          cmdTemp.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dsTemp As New clsDsPRODUCTTYPE

            daTemp.Fill(dsTemp, "PRODUCTTYPE")

            Return dsTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Runs the same keyed query as the keyed GetDataSet and returns the same kind of data set; only
  ''' the method name in its error message differs.
  ''' </summary>
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intfldProductTypeID As Integer) As clsDsPRODUCTTYPE
    Using clsPerformance As New TraceObject
      Try
        Dim strSQL As String
        strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] " & _
                 "FROM [PRODUCTTYPE]"
        strSQL &= " WHERE [fldProductTypeID] = @fldProductTypeID"

        Using cmdTemp As New SqlCommand(strSQL, scConnection, stTransaction)
          cmdTemp.CommandTimeout = 5
          cmdTemp.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

          Using daTemp As New SqlDataAdapter(cmdTemp)
            Dim dsTemp As New clsDsPRODUCTTYPE

            ' When no row has this ID, the PRODUCTTYPE table in the returned data set has zero
            ' rows rather than causing an error.
            daTemp.Fill(dsTemp, "PRODUCTTYPE")

            Return dsTemp
          End Using
        End Using

      Catch exThread As Threading.ThreadAbortException
        clsPerformance.Exception(exThread)
        Throw
      Catch ex As Exception
        clsPerformance.Exception(ex)
        ' The message names GetRecord, so failures from this method can be told apart from those
        ' raised by the keyed GetDataSet.
        Throw New ApplicationException("clsDbPRODUCTTYPE.GetRecord: Error retrieving data from table ""PRODUCTTYPE"": " & ex.Message, ex)
      End Try
    End Using
  End Function

End Class
