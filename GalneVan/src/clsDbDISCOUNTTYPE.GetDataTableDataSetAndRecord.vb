Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbDISCOUNTTYPE


  ' *******************************************************************************************
  ' 
  ' METHODS
  ' 
  ' 
  ' *******************************************************************************************


#Region "Methods"

  ''' <summary>
  ''' Returns a typed data table with all records sorted as specified.
  ''' </summary>
  Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtDISCOUNTTYPE

    ' Filters by the named parameters, comparing string values with LIKE and the rest with =, then
    ' sorts by strOrderBy. The result is a typed table rather than a dataset. Leaving the Using
    ' block disposes the tracer whether the query returns or throws.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtbData As clsDtDISCOUNTTYPE


      Try
        Dim strSQL As String
        Dim aspCurrent As SqlParameter
        ' Each parameter becomes one predicate. Its column is the parameter name with every
        ' leading and trailing "@" trimmed, so "@fldDiscountTypeActive" targets
        ' [fldDiscountTypeActive]. A Nothing or DBNull value is not a String, so it is compared
        ' with =. Under ANSI_NULLS ON, = NULL matches no row.
        Dim aslstWhere As New List(Of String)

        ' ******************************************************
        '
        ' BUILD SELECT STATEMENT
        '
        ' ******************************************************

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

        ' Loop through parameters, select records matching all parameter=value pairs.
        For Each aspCurrent In aspParams

          ' We require the parameter names to be exactly like the field names to which they compare.
          If Not aspCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspCurrent.ParameterName)
          ' Note: Cannot select SQL_VARIANTs by value.
          If TypeOf aspCurrent.Value Is String Then
            ' Compare string values with LIKE, which is slow.
            aslstWhere.Add("[" & aspCurrent.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & aspCurrent.ParameterName)
          Else
            ' Compare non-string values with equality (=), which is fast.
            aslstWhere.Add("[" & aspCurrent.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & aspCurrent.ParameterName)
          End If
        Next

        ' With no parameters the WHERE clause is left out and every row is returned. With two
        ' parameters the text becomes "... WHERE [fldDiscountTypeActive] = @fldDiscountTypeActive
        ' AND [fldDiscountTypeDescription] LIKE @fldDiscountTypeDescription". In a LIKE predicate,
        ' % and _ inside the value act as wildcards.
        If aslstWhere.Count > 0 Then strSQL &= " WHERE " & Join(aslstWhere.ToArray, " AND ")

        ' strOrderBy is inserted exactly as written and must be a valid ORDER BY list, for example
        ' "[fldDiscountTypeDescription] DESC". An empty string or Nothing leaves a bare ORDER BY,
        ' which the server refuses. That error reaches the caller as the wrapped
        ' ApplicationException.
        strSQL &= " ORDER BY " & strOrderBy


        ' ******************************************************
        '
        ' EXECUTE QUERY
        '
        ' ******************************************************

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5
          ' These are the same SqlParameter objects whose names were written into the WHERE text,
          ' so every placeholder gets its value. A parameter object can belong to only one
          ' SqlParameterCollection at a time, and AddRange rejects one that another command still
          ' holds.
          sccCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtbData = New clsDtDISCOUNTTYPE

            ' Result columns go into the table columns of the same name, so the SELECT list and
            ' clsDtDISCOUNTTYPE must agree on names. By default, a result column the table lacks
            ' is added to it. Fill opens a closed connection and closes it afterwards, and leaves
            ' an open one open. If the connection has a pending local transaction, stTransaction
            ' must be that transaction or the command is refused.
            sdaAdapter.Fill(dtbData)

          End Using

        End Using


      Catch ex As System.Threading.ThreadAbortException

        ' ThreadAbortException is caught before the general handler so it is rethrown unwrapped.
        ' The runtime raises it again at the end of the catch anyway. Wrapping it in an
        ' ApplicationException would hide the abort from callers.
        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        ' Any other failure, including a SqlException after the 5-second command timeout, is
        ' traced and then wrapped. Callers therefore see one exception type, with the cause kept
        ' in InnerException.
        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: " & _
                                       "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                       exp.Message, _
                                       exp)

      End Try

      ' This line is reached only after Fill succeeded, since every catch rethrows. When nothing
      ' matches, the table is empty rather than Nothing.
      Return dtbData

    End Using

  End Function


  ''' <summary>
  ''' Returns a typed data table with the given keys.
  ''' </summary>
  Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
      ByVal lngfldDiscountTypeID As Long) As clsDtDISCOUNTTYPE

    ' Returns the rows whose fldDiscountTypeID equals the given value. No match gives an empty
    ' table.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtbData As clsDtDISCOUNTTYPE

      Try
        Dim strSQL As String

        ' ******************************************************
        '
        ' BUILD SELECT STATEMENT
        '
        ' ******************************************************

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

        ' ******************************************************
        '
        ' EXECUTE QUERY
        '
        ' ******************************************************

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5
          ' AddWithValue infers bigint from the Long argument. Passing 7 sends @fldDiscountTypeID
          ' = 7 as bigint. The name must match the placeholder in strSQL exactly, or the server
          ' reports an undeclared variable.
          sccCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtbData = New clsDtDISCOUNTTYPE

            sdaAdapter.Fill(dtbData)

          End Using

        End Using

      Catch ex As System.Threading.ThreadAbortException

        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: " & _
                                      "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                      exp.Message, _
                                      exp)

      End Try

      ' Reached only after a successful Fill; the table holds zero rows when the ID is not found.
      Return dtbData

    End Using

  End Function


  ''' <summary>
  ''' Returns a typed data table with the given keys sorted as requested.
  ''' </summary>
  Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountTypeID As Long) As clsDtDISCOUNTTYPE

    ' Uses the same key filter as GetDataTable, followed by a caller-supplied ORDER BY. That
    ' clause is appended as written, so an empty strOrderBy makes the statement fail.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtbData As clsDtDISCOUNTTYPE

      Try
        Dim strSQL As String

        ' ******************************************************
        '
        ' BUILD SELECT STATEMENT
        '
        ' ******************************************************

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID" & _
                 " ORDER BY " & strOrderBy

        ' ******************************************************
        '
        ' EXECUTE QUERY
        '
        ' ******************************************************

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5
          ' The name must match the @fldDiscountTypeID placeholder in strSQL.
          sccCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtbData = New clsDtDISCOUNTTYPE
            sdaAdapter.Fill(dtbData)

          End Using

        End Using

      Catch ex As System.Threading.ThreadAbortException

        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: " & _
                                      "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                      exp.Message, _
                                      exp)

      End Try

      Return dtbData

    End Using

  End Function


  ''' <summary>
  ''' Returns a typed dataset with all records in the table.
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsDISCOUNTTYPE

    ' No filter is applied, so every row of DISCOUNTTYPE is read. The work grows with the table
    ' while the command still has only 5 seconds to run.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtsData As clsDsDISCOUNTTYPE

      Try
        Dim strSQL As String

        ' ******************************************************
        '
        ' BUILD SELECT STATEMENT
        '
        ' ******************************************************

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"


        ' ******************************************************
        '
        ' EXECUTE QUERY
        '
        ' ******************************************************

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtsData = New clsDsDISCOUNTTYPE

            ' Rows go into the dataset table named "DISCOUNTTYPE". If clsDsDISCOUNTTYPE names its
            ' table differently, Fill adds a separate untyped table and leaves the typed one
            ' empty.
            sdaAdapter.Fill(dtsData, "DISCOUNTTYPE")

          End Using

        End Using


      Catch ex As System.Threading.ThreadAbortException

        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: " & _
                                      "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                      exp.Message, _
                                      exp)

      End Try

      Return dtsData

    End Using

  End Function


  ''' <summary>
  ''' Returns a typed dataset with all records sorted as requested.
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsDISCOUNTTYPE

    ' Reads every row and sorts it by strOrderBy, which is appended as written and must not be
    ' empty.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtsData As clsDsDISCOUNTTYPE

      Try
        Dim strSQL As String

        ' ******************************************************
        '
        ' BUILD SELECT STATEMENT
        '
        ' ******************************************************

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]" & " ORDER BY " & strOrderBy

        ' ******************************************************
        '
        ' EXECUTE QUERY
        '
        ' ******************************************************

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtsData = New clsDsDISCOUNTTYPE

            ' Fills the table named "DISCOUNTTYPE", which must match the typed table's name for
            ' the typed rows to be populated.
            sdaAdapter.Fill(dtsData, "DISCOUNTTYPE")

          End Using

        End Using

      Catch ex As System.Threading.ThreadAbortException

        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: " & _
                                      "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                      exp.Message, _
                                      exp)

      End Try

      Return dtsData

    End Using

  End Function


  ''' <summary>
  ''' Returns a typed dataset with all records matching all parameter=value pairs.
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE

    ' Unlike the Like variants, every parameter is compared with =, strings included. A string
    ' value must therefore equal the field, and % or _ have no wildcard meaning.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtsData As clsDsDISCOUNTTYPE

      Try
        Dim strSQL As String
        Dim aspCurrent As SqlParameter
        Dim aslstWhere As New List(Of String)

        ' ******************************************************
        '
        ' BUILD SELECT STATEMENT
        '
        ' ******************************************************

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

        ' Loop through parameters, select records matching all parameter=value pairs.
        For Each aspCurrent In aspParams

          ' We require the parameter names to be exactly like the field names to which they compare.
          If Not aspCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspCurrent.ParameterName)
          ' Note: Cannot select SQL_VARIANTs by value.

          ' Compare non-string values with equality (=), which is fast.
          aslstWhere.Add("[" & aspCurrent.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & aspCurrent.ParameterName)

        Next

        ' With no parameters no WHERE clause is added, and every row is returned.
        If aslstWhere.Count > 0 Then strSQL &= " WHERE " & Join(aslstWhere.ToArray, " AND ")

        ' ******************************************************
        '
        ' EXECUTE QUERY
        '
        ' ******************************************************

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5
          ' Attaches the caller's parameter objects, so none of them may still belong to another
          ' command's collection.
          sccCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtsData = New clsDsDISCOUNTTYPE

            sdaAdapter.Fill(dtsData, "DISCOUNTTYPE")

          End Using

        End Using

      Catch ex As System.Threading.ThreadAbortException

        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: " & _
                                      "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                      exp.Message, _
                                      exp)

      End Try

      Return dtsData

    End Using

  End Function


  ''' <summary>
  ''' Returns a typed dataset with all records matching all parameter=value pairs sorted as requested.
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE

    ' Applies an equality-only filter and then the caller's sort. String values must match
    ' exactly, and strOrderBy must be a valid non-empty ORDER BY list.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtsData As clsDsDISCOUNTTYPE


      Try
        Dim strSQL As String
        Dim aspCurrent As SqlParameter
        Dim aslstWhere As New List(Of String)

        '
        ' BUILD SELECT STATEMENT
        '

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

        ' Loop through parameters, select records matching all parameter=value pairs.
        For Each aspCurrent In aspParams

          ' We require the parameter names to be exactly like the field names to which they compare.
          If Not aspCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspCurrent.ParameterName)
          ' Note: Cannot select SQL_VARIANTs by value.

          ' Compare non-string values with equality (=), which is fast.
          aslstWhere.Add("[" & aspCurrent.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & aspCurrent.ParameterName)

        Next

        ' If no predicates were built, the query reads all rows before sorting.
        If aslstWhere.Count > 0 Then strSQL &= " WHERE " & Join(aslstWhere.ToArray, " AND ")

        strSQL &= " ORDER BY " & strOrderBy

        '
        ' EXECUTE QUERY
        '

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5
          sccCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtsData = New clsDsDISCOUNTTYPE

            sdaAdapter.Fill(dtsData, "DISCOUNTTYPE")

          End Using

        End Using

      Catch ex As System.Threading.ThreadAbortException

        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: " & _
                                       "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                       exp.Message, _
                                       exp)

      End Try

      Return dtsData

    End Using

  End Function


  ''' <summary>
  ''' Returns a typed dataset with all records matching all parameter=value pairs where string parameters are compared to fields using LIKE.
  ''' </summary>
  Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE

    ' String values are compared with LIKE, which is slow. Any other value, including Nothing and
    ' DBNull, is compared with =.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtsData As clsDsDISCOUNTTYPE


      Try
        Dim strSQL As String
        Dim aspCurrent As SqlParameter
        Dim aslstWhere As New List(Of String)


        '
        ' BUILD SELECT STATEMENT
        '

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

        ' Loop through parameters, select records matching all parameter=value pairs.
        For Each aspCurrent In aspParams

          ' We require the parameter names to be exactly like the field names to which they compare.
          If Not aspCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspCurrent.ParameterName)
          ' Note: Cannot select SQL_VARIANTs by value.
          If TypeOf aspCurrent.Value Is String Then
            ' Compare string values with LIKE, which is slow.
            aslstWhere.Add("[" & aspCurrent.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & aspCurrent.ParameterName)
          Else
            ' Compare non-string values with equality (=), which is fast.
            aslstWhere.Add("[" & aspCurrent.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & aspCurrent.ParameterName)
          End If

        Next

        ' Predicates are joined with AND, so a row must satisfy every parameter to be returned.
        If aslstWhere.Count > 0 Then strSQL &= " WHERE " & Join(aslstWhere.ToArray, " AND ")


        '
        ' EXECUTE QUERY
        '

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5
          sccCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtsData = New clsDsDISCOUNTTYPE

            sdaAdapter.Fill(dtsData, "DISCOUNTTYPE")

          End Using

        End Using

      Catch ex As System.Threading.ThreadAbortException

        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: " & _
                                       "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                       exp.Message, _
                                       exp)

      End Try

      Return dtsData

    End Using

  End Function


  ''' <summary>
  ''' Returns a typed dataset with all records matching all parameter=value pairs where string parameters are compared to fields using LIKE sorted as requested.
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE

    ' Combines the LIKE filter for string values with a caller-supplied sort.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtsData As clsDsDISCOUNTTYPE


      Try
        Dim strSQL As String
        Dim aspCurrent As SqlParameter
        Dim aslstWhere As New List(Of String)


        '
        ' BUILD SELECT STATEMENT
        '

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

        ' Loop through parameters, select records matching all parameter=value pairs.
        For Each aspCurrent In aspParams

          ' We require the parameter names to be exactly like the field names to which they compare.
          If Not aspCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspCurrent.ParameterName)
          ' Note: Cannot select SQL_VARIANTs by value.
          If TypeOf aspCurrent.Value Is String Then
            ' Compare string values with LIKE, which is slow.
            aslstWhere.Add("[" & aspCurrent.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & aspCurrent.ParameterName)
          Else
            ' Compare non-string values with equality (=), which is fast.
            aslstWhere.Add("[" & aspCurrent.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & aspCurrent.ParameterName)
          End If

        Next

        If aslstWhere.Count > 0 Then strSQL &= " WHERE " & Join(aslstWhere.ToArray, " AND ")

        ' strOrderBy is appended after the WHERE clause exactly as written.
        strSQL &= " ORDER BY " & strOrderBy


        '
        ' EXECUTE QUERY
        '

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5
          sccCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtsData = New clsDsDISCOUNTTYPE

            sdaAdapter.Fill(dtsData, "DISCOUNTTYPE")

          End Using

        End Using

      Catch ex As System.Threading.ThreadAbortException

        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: " & _
                                       "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                       exp.Message, _
                                       exp)

      End Try

      Return dtsData

    End Using

  End Function


  ''' <summary>
  ''' Returns a typed dataset with the given keys.
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountTypeID As Long) As clsDsDISCOUNTTYPE

    ' Returns a dataset holding the rows whose fldDiscountTypeID equals the given value. No match
    ' leaves the "DISCOUNTTYPE" table empty.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtsData As clsDsDISCOUNTTYPE

      Try
        Dim strSQL As String

        ' ******************************************************
        '
        ' BUILD SELECT STATEMENT
        '
        ' ******************************************************

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

        ' ******************************************************
        '
        ' EXECUTE QUERY
        '
        ' ******************************************************

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5

          ' The Long argument is sent as bigint under the exact placeholder name used in strSQL.
          sccCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtsData = New clsDsDISCOUNTTYPE

            sdaAdapter.Fill(dtsData, "DISCOUNTTYPE")

          End Using

        End Using

      Catch ex As System.Threading.ThreadAbortException

        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: " & _
                                      "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                      exp.Message, _
                                      exp)

      End Try

      Return dtsData

    End Using

  End Function


  ''' <summary>
  ''' Returns a data set with the given keys.
  ''' </summary>
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
      ByVal lngfldDiscountTypeID As Long) As clsDsDISCOUNTTYPE

    ' Runs the same key query as the keyed GetDataSet overload and returns the whole dataset. The
    ' only difference is the GetRecord prefix on the error message.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtsData As clsDsDISCOUNTTYPE

      Try
        Dim strSQL As String

        ' ******************************************************
        '
        ' BUILD SELECT STATEMENT
        '
        ' ******************************************************

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

        ' ******************************************************
        '
        ' EXECUTE QUERY
        '
        ' ******************************************************

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5
          ' The placeholder and parameter names must stay identical.
          sccCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtsData = New clsDsDISCOUNTTYPE

            sdaAdapter.Fill(dtsData, "DISCOUNTTYPE")

          End Using

        End Using

      Catch ex As System.Threading.ThreadAbortException

        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetRecord: " & _
                                      "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                      exp.Message, _
                                      exp)

      End Try

      Return dtsData

    End Using

  End Function


  ''' <summary>
  ''' Returns a data set with all records matching all parameter=value pairs.
  ''' </summary>
  Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE

    ' Every parameter is matched with =, including strings. Zero parameters return every row
    ' rather than a single record.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtsData As clsDsDISCOUNTTYPE


      Try
        Dim strSQL As String
        Dim aspCurrent As SqlParameter
        Dim aslstWhere As New List(Of String)


        '
        ' BUILD SELECT STATEMENT
        '

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

        ' Loop through parameters, select records matching all parameter=value pairs.
        For Each aspCurrent In aspParams

          ' We require the parameter names to be exactly like the field names to which they compare.
          If Not aspCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspCurrent.ParameterName)

          ' Compare non-string values with equality (=), which is fast.
          aslstWhere.Add("[" & aspCurrent.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & aspCurrent.ParameterName)

        Next

        ' Predicates are joined with AND, and the WHERE clause is skipped when none were built.
        If aslstWhere.Count > 0 Then strSQL &= " WHERE " & Join(aslstWhere.ToArray, " AND ")

        '
        ' EXECUTE QUERY
        '

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5
          sccCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtsData = New clsDsDISCOUNTTYPE

            sdaAdapter.Fill(dtsData, "DISCOUNTTYPE")

          End Using

        End Using

      Catch ex As System.Threading.ThreadAbortException

        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetRecord: " & _
                                       "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                       exp.Message, _
                                       exp)

      End Try

      Return dtsData

    End Using

  End Function


  ''' <summary>
  ''' Returns a typed dataset with all records matching all parameter=value pairs where string parameters are compared to fields using LIKE.
  ''' </summary>
  Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE

    ' Uses the same filter rules as GetDataSetLike, with the GetRecord prefix on the error
    ' message. Because string values go through LIKE, a pattern can return several rows.
    Using otiTracer As New modPerformance.TraceObject

      Dim dtsData As clsDsDISCOUNTTYPE


      Try
        Dim strSQL As String
        Dim aspCurrent As SqlParameter
        Dim aslstWhere As New List(Of String)


        '
        ' BUILD SELECT STATEMENT
        '

        ' SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]
        strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

        ' Loop through parameters, select records matching all parameter=value pairs.
        For Each aspCurrent In aspParams

          ' We require the parameter names to be exactly like the field names to which they compare.
          If Not aspCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspCurrent.ParameterName)
          ' Note: Cannot select SQL_VARIANTs by value.
          If TypeOf aspCurrent.Value Is String Then
            ' Compare string values with LIKE, which is slow.
            aslstWhere.Add("[" & aspCurrent.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & aspCurrent.ParameterName)
          Else
            ' Compare non-string values with equality (=), which is fast.
            aslstWhere.Add("[" & aspCurrent.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & aspCurrent.ParameterName)
          End If

        Next

        ' Zero parameters give no WHERE clause, so the whole table is returned.
        If aslstWhere.Count > 0 Then strSQL &= " WHERE " & Join(aslstWhere.ToArray, " AND ")


        '
        ' EXECUTE QUERY
        '

        Using sccCommand As New SqlCommand(strSQL, scConnection, stTransaction)
          ' Set command timeout.
          sccCommand.CommandTimeout = 5
          sccCommand.Parameters.AddRange(aspParams)

          Using sdaAdapter As New SqlDataAdapter(sccCommand)

            ' Use base class' Fill method to populate dataset.
            dtsData = New clsDsDISCOUNTTYPE

            sdaAdapter.Fill(dtsData, "DISCOUNTTYPE")

          End Using

        End Using

      Catch ex As System.Threading.ThreadAbortException

        otiTracer.Exception(ex)

        Throw

      Catch exp As Exception

        otiTracer.Exception(exp)

        Throw New ApplicationException("clsDbDISCOUNTTYPE.GetRecord: " & _
                                       "Error retrieving data from table ""DISCOUNTTYPE"": " & _
                                       exp.Message, _
                                       exp)

      End Try

      Return dtsData

    End Using

  End Function


#End Region


End Class
