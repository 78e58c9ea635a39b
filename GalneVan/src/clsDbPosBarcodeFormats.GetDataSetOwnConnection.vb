Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbPosBarcodeFormats

  ''' <summary>
  ''' Checks that a sort expression holds only column names, brackets,
  ''' commas, dots and the words ASC / DESC.
  ''' </summary>
  Private Shared Function SafeOrderBy(ByVal strOrderBy As String) As String
    If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
    ' The pattern admits only a comma-separated list of column names, each plain or bracketed,
    ' optionally dotted and followed by ASC or DESC. So "[PrefixMatch] DESC, [ID]" passes and
    ' "ID; SELECT 1" or "ID DELETE FROM PosBarcodeFormats" fails.
    If strOrderBy IsNot Nothing AndAlso _
          Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
      ' This is thrown inside the callers' Try blocks, before any connection is opened. The
      ' general handler there catches it and wraps it in a second ApplicationException that keeps
      ' this one as InnerException.
      Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
    End If
    Return strOrderBy
  End Function

  ' Returns a strongly-typed DataTable from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataTable from table PosBarcodeFormats
  ''' with the parameters filtered in the WHERE clause using
  ''' the LIKE operator for string values and equals (=) otherwise.
  ''' </summary>
  Friend Shared Function GetDataTableLikeSort(strOrderBy As String,
        ByVal ParamArray aspParams() As SqlParameter) As clsDtPosBarcodeFormats
    Using trc As New TraceObject
      Dim dt As clsDtPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]
        ' Generate command text:
        Dim lst As New List(Of String)
        Dim strSql As String = _
              "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

        For Each param In aspParams
          ' The parameter name does two jobs. With the "@" trimmed it becomes the bracketed column
          ' name, and as given it is the placeholder. For example, "@PrefixMatch" gives
          ' "[PrefixMatch] LIKE @PrefixMatch", so the name must match a column of
          ' PosBarcodeFormats or the server rejects the statement when Fill runs.
          If Not param.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
              "Parameter name missing leading '@'. Parameter: " & _
              param.ParameterName)
          End If
          ' Use LIKE operator when filtering string columns.
          If (TypeOf param.Value Is String) Then
            ' A String value is compared with LIKE, so "%" and "_" in it act as wildcards. "12%"
            ' matches every PrefixMatch that starts with "12". Values of any other type,
            ' DBNull.Value included, take "=" on the branch below.
            lst.Add("[" & _
                param.ParameterName.Trim(New Char() {CChar("@")}) & _
                "] LIKE " & param.ParameterName)
          Else
            ' Under SQL Server's default ANSI_NULLS setting, comparing with "=" against a DBNull
            ' value matches no row.
            lst.Add("[" & _
                param.ParameterName.Trim(New Char() {CChar("@")}) & _
                "] = " & param.ParameterName)
          End If
        Next
        ' With no parameters the WHERE clause is left off and every row of the table comes back.
        If lst.Count > 0 Then
          ' Every condition must hold. Two parameters give "WHERE [PrefixMatch] LIKE @PrefixMatch
          ' AND [ID] = @ID".
          strSql &= " WHERE " & Join(lst.ToArray(), " AND ")
        End If
        ' ORDER BY is appended after the WHERE clause because SQL requires it to come last. The
        ' expression is checked before the connection is opened.
        strSql &= " ORDER BY " & SafeOrderBy(strOrderBy)
        ' Execute
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            ' Sixty seconds, where the ADO.NET default is thirty. A timeout surfaces as a
            ' SqlException and is wrapped by the handler below.
            cmd.CommandTimeout = 60
            ' These are the caller's own SqlParameter objects. A SqlParameter can belong to only
            ' one parameter collection at a time, so callers pass new objects on each call rather
            ' than ones already added to another command.
            cmd.Parameters.AddRange(aspParams)
            Using adp As New SqlDataAdapter(cmd)
              dt = New clsDtPosBarcodeFormats
              ' An empty result gives an empty table, not Nothing. Callers check the row count
              ' rather than testing for Nothing.
              adp.Fill(dt)
            End Using
          End Using
          cnt.Close()
        End Using
        ' ========================================================

      Catch exThread As System.Threading.ThreadAbortException
        ' The abort is logged and rethrown unchanged, so it keeps its type instead of becoming an
        ' ApplicationException. The runtime would raise it again at the end of this Catch in any
        ' case.
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        ' The original exception is kept as InnerException, and its message is also copied into
        ' this one.
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataTable" & _
              ": Error retrieving data from table ""PosBarcodeFormats"": " & _
              ex.Message, ex)
      End Try
      ' This is reached only after Fill succeeded, since every failure leaves by a Throw.
      Return dt
    End Using
  End Function

  ' Returns a strongly-typed DataTable from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataTable from table PosBarcodeFormats
  ''' filtered using the Primary Key.
  ''' </summary>
  Friend Shared Function GetDataTable(ByVal intID As Integer) As  _
        clsDtPosBarcodeFormats
    Using trc As New TraceObject
      Dim dt As clsDtPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID
        Dim strSql As String = _
               "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID"
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            ' AddWithValue infers SqlDbType.Int from the Integer argument, so the comparison with
            ' [ID] needs no conversion in the statement text.
            cmd.Parameters.AddWithValue("@ID", intID)
            Using adp As New SqlDataAdapter(cmd)
              dt = New clsDtPosBarcodeFormats
              adp.Fill(dt)
            End Using
          End Using
          cnt.Close()
        End Using
        ' ========================================================

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataTable" & _
              ": Error retrieving data from table ""PosBarcodeFormats"": " & _
              ex.Message, ex)
      End Try
      Return dt
    End Using
  End Function

  ' Returns a strongly-typed DataTable from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataTable from table PosBarcodeFormats
  ''' filtered using the Primary Key.
  ''' </summary>
  Friend Shared Function GetDataTableSort(strOrderBy As String, _
        ByVal intID As Integer) As clsDtPosBarcodeFormats
    Using trc As New TraceObject
      Dim dt As clsDtPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID
        Dim strSql As String = _
               "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID" & _
               " ORDER BY " & SafeOrderBy(strOrderBy)
        ' The sort expression was checked while strSql was built, so a rejected expression never
        ' opens a connection.
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            cmd.Parameters.AddWithValue("@ID", intID)
            Using adp As New SqlDataAdapter(cmd)
              dt = New clsDtPosBarcodeFormats
              adp.Fill(dt)
            End Using
          End Using
          cnt.Close()
        End Using
        ' ========================================================

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataTable" & _
              ": Error retrieving data from table ""PosBarcodeFormats"": " & _
              ex.Message, ex)
      End Try
      Return dt
    End Using
  End Function

  ' Returns a strongly-typed DataSet from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataSet from table PosBarcodeFormats.
  ''' </summary>
  Friend Shared Function GetDataSet() As clsDsPosBarcodeFormats
    Using trc As New TraceObject
      Dim ds As clsDsPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] 
        Dim strSql As String = _
              "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            Using adp As New SqlDataAdapter(cmd)
              ds = New clsDsPosBarcodeFormats
              ' The table name must match the typed dataset's table. When no table of that name
              ' exists, Fill adds a new untyped one and the typed table stays empty.
              adp.Fill(ds, "PosBarcodeFormats")
            End Using
          End Using
          cnt.Close()
        End Using
        ' ========================================================

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet" & _
             ": Error retrieving data from table ""PosBarcodeFormats"": " & _
             ex.Message, ex)
      End Try
      Return ds
    End Using
  End Function

  ''' <summary>
  ''' Returns a strongly-typed DataSet from table PosBarcodeFormats.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsPosBarcodeFormats
    Using trc As New TraceObject
      Dim ds As clsDsPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]  ORDER BY
        Dim strSql As String = _
              "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]" & _
               " ORDER BY " & SafeOrderBy(strOrderBy)
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            Using adp As New SqlDataAdapter(cmd)
              ds = New clsDsPosBarcodeFormats
              ' The table name must match the typed dataset's table; otherwise Fill creates a
              ' separate untyped table.
              adp.Fill(ds, "PosBarcodeFormats")
            End Using
          End Using
          cnt.Close()
        End Using
        ' ========================================================

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet" & _
             ": Error retrieving data from table ""PosBarcodeFormats"": " & _
             ex.Message, ex)
      End Try
      Return ds
    End Using
  End Function

  ' Returns a strongly-typed DataSet from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataSet from table PosBarcodeFormats 
  ''' with the parameters filtered in the WHERE clause using
  ''' equals (=) operator.
  ''' </summary>
  Friend Shared Function GetDataSet( _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats
    Using trc As New TraceObject
      Dim ds As clsDsPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [Column = Value] AND ...
        Dim lst As New List(Of String)
        Dim strSql As String = _
              "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

        For Each param In aspParams
          If Not param.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
              "Parameter name missing leading '@'. Parameter: " & _
              param.ParameterName)
          End If
          ' This is always "=", even for strings, so "%" or "_" in a value is matched literally.
          ' The Like variants switch to LIKE for String values.
          lst.Add("[" & _
               param.ParameterName.Trim(New Char() {CChar("@")}) & _
               "] = " & param.ParameterName)
        Next
        If lst.Count > 0 Then
          strSql &= " WHERE " & Join(lst.ToArray(), " AND ")
        End If
        ' ========================================================

        ' Execute
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            ' The caller's SqlParameter objects are attached directly, and each may belong to only
            ' one command's collection at a time.
            cmd.Parameters.AddRange(aspParams)
            Using adp As New SqlDataAdapter(cmd)
              ds = New clsDsPosBarcodeFormats
              adp.Fill(ds, "PosBarcodeFormats")
            End Using
          End Using
          cnt.Close()
        End Using

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet" & _
             ": Error retrieving data from table ""PosBarcodeFormats"": " & _
             ex.Message, ex)
      End Try
      Return ds
    End Using
  End Function

  ' Returns a strongly-typed DataSet from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataSet from table PosBarcodeFormats 
  ''' with the parameters filtered in the WHERE clause using
  ''' equals (=) operator.
  ''' </summary>
  Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats
    Using trc As New TraceObject
      Dim ds As clsDsPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [Column = Value] AND ...
        Dim lst As New List(Of String)
        Dim strSql As String = _
              "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

        For Each param In aspParams
          If Not param.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
              "Parameter name missing leading '@'. Parameter: " & _
              param.ParameterName)
          End If
          ' This is always "=", even for strings, so wildcard characters in a value are matched
          ' literally.
          lst.Add("[" & _
               param.ParameterName.Trim(New Char() {CChar("@")}) & _
               "] = " & param.ParameterName)
        Next
        If lst.Count > 0 Then
          strSql &= " WHERE " & Join(lst.ToArray(), " AND ")
        End If
        ' ORDER BY goes after the WHERE clause. The expression is checked here, so a rejected one
        ' throws before the connection opens.
        strSql &= " ORDER BY " & SafeOrderBy(strOrderBy)
        ' ========================================================

        ' Execute
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            ' The caller's SqlParameter objects are attached directly, and each may belong to only
            ' one command's collection at a time.
            cmd.Parameters.AddRange(aspParams)
            Using adp As New SqlDataAdapter(cmd)
              ds = New clsDsPosBarcodeFormats
              adp.Fill(ds, "PosBarcodeFormats")
            End Using
          End Using
          cnt.Close()
        End Using

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet" & _
             ": Error retrieving data from table ""PosBarcodeFormats"": " & _
             ex.Message, ex)
      End Try
      Return ds
    End Using
  End Function

  ' Returns a strongly-typed DataSet from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataSet from table PosBarcodeFormats 
  ''' with the parameters filtered in the WHERE clause using
  ''' the LIKE operator for string values and equals (=) otherwise.
  ''' </summary>
  Friend Shared Function GetDataSetLike( _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats
    Using trc As New TraceObject
      Dim ds As clsDsPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [Column LIKE Value] AND ...
        Dim lst As New List(Of String)
        Dim strSql As String = _
              "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

        For Each param In aspParams
          If Not param.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
              "Parameter name missing leading '@'. Parameter: " & _
              param.ParameterName)
          End If
          ' Use LIKE operator when filtering string columns.
          If (TypeOf param.Value Is String) Then
            ' String values use LIKE, so "%" and "_" act as wildcards. Other types, DBNull.Value
            ' included, use "=".
            lst.Add("[" & _
               param.ParameterName.Trim(New Char() {CChar("@")}) & _
               "] LIKE " & param.ParameterName)
          Else
            lst.Add("[" & _
               param.ParameterName.Trim(New Char() {CChar("@")}) & _
               "] = " & param.ParameterName)
          End If
        Next
        If lst.Count > 0 Then
          strSql &= " WHERE " & Join(lst.ToArray(), " AND ")
        End If
        ' ========================================================

        ' Execute
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            ' The caller's SqlParameter objects are attached directly, and each may belong to only
            ' one command's collection at a time.
            cmd.Parameters.AddRange(aspParams)
            Using adp As New SqlDataAdapter(cmd)
              ds = New clsDsPosBarcodeFormats
              adp.Fill(ds, "PosBarcodeFormats")
            End Using
          End Using
          cnt.Close()
        End Using

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet" & _
             ": Error retrieving data from table ""PosBarcodeFormats"": " & _
             ex.Message, ex)
      End Try
      Return ds
    End Using
  End Function

  ' Returns a strongly-typed DataSet from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataSet from table PosBarcodeFormats 
  ''' with the parameters filtered in the WHERE clause using
  ''' the LIKE operator for string values and equals (=) otherwise.
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats
    Using trc As New TraceObject
      Dim ds As clsDsPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [Column LIKE Value] AND ...
        Dim lst As New List(Of String)
        Dim strSql As String = _
              "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

        For Each param In aspParams
          If Not param.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
              "Parameter name missing leading '@'. Parameter: " & _
              param.ParameterName)
          End If
          ' Use LIKE operator when filtering string columns.
          If (TypeOf param.Value Is String) Then
            ' String values use LIKE, so "%" and "_" act as wildcards. Other types, DBNull.Value
            ' included, use "=".
            lst.Add("[" & _
               param.ParameterName.Trim(New Char() {CChar("@")}) & _
               "] LIKE " & param.ParameterName)
          Else
            lst.Add("[" & _
               param.ParameterName.Trim(New Char() {CChar("@")}) & _
               "] = " & param.ParameterName)
          End If
        Next
        If lst.Count > 0 Then
          strSql &= " WHERE " & Join(lst.ToArray(), " AND ")
        End If
        ' ORDER BY goes after the WHERE clause. The expression is checked before any connection
        ' opens.
        strSql &= " ORDER BY " & SafeOrderBy(strOrderBy)
        ' ========================================================

        ' Execute
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            ' The caller's SqlParameter objects are attached directly, and each may belong to only
            ' one command's collection at a time.
            cmd.Parameters.AddRange(aspParams)
            Using adp As New SqlDataAdapter(cmd)
              ds = New clsDsPosBarcodeFormats
              adp.Fill(ds, "PosBarcodeFormats")
            End Using
          End Using
          cnt.Close()
        End Using

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet" & _
             ": Error retrieving data from table ""PosBarcodeFormats"": " & _
             ex.Message, ex)
      End Try
      Return ds
    End Using
  End Function

  ' Returns a strongly-typed DataSet from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataSet from table PosBarcodeFormats
  ''' filtered using the Primary Key.
  ''' </summary>
  Friend Shared Function GetDataSet( _
        ByVal intID As Integer) As clsDsPosBarcodeFormats
    Using trc As New TraceObject
      Dim ds As clsDsPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID
        Dim strSql As String = _
               "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID"
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            ' AddWithValue infers SqlDbType.Int from the Integer argument.
            cmd.Parameters.AddWithValue("@ID", intID)
            Using adp As New SqlDataAdapter(cmd)
              ds = New clsDsPosBarcodeFormats
              adp.Fill(ds, "PosBarcodeFormats")
            End Using
          End Using
          cnt.Close()
        End Using
        ' ========================================================

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet" & _
             ": Error retrieving data from table ""PosBarcodeFormats"": " & _
             ex.Message, ex)
      End Try
      Return ds
    End Using
  End Function

  ' Returns a strongly-typed DataSet from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataSet from table PosBarcodeFormats
  ''' filtered using the Primary Key.
  ''' </summary>
  Friend Shared Function GetDataSetSort(strOrderBy As String, _
        ByVal intID As Integer) As clsDsPosBarcodeFormats
    Using trc As New TraceObject
      Dim ds As clsDsPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID
        Dim strSql As String = _
               "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID" & _
               " ORDER BY " & SafeOrderBy(strOrderBy)
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            ' AddWithValue infers SqlDbType.Int from the Integer argument. The sort expression was
            ' already checked when strSql was built.
            cmd.Parameters.AddWithValue("@ID", intID)
            Using adp As New SqlDataAdapter(cmd)
              ds = New clsDsPosBarcodeFormats
              adp.Fill(ds, "PosBarcodeFormats")
            End Using
          End Using
          cnt.Close()
        End Using
        ' ========================================================

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataSet" & _
             ": Error retrieving data from table ""PosBarcodeFormats"": " & _
             ex.Message, ex)
      End Try
      Return ds
    End Using
  End Function

  ' Returns a strongly-typed DataSet from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataSet from table PosBarcodeFormats 
  ''' filtered using the Primary Key.
  ''' </summary>
  Friend Shared Function GetRecord( _
        ByVal intID As Integer) As clsDsPosBarcodeFormats
    Using trc As New TraceObject
      Dim ds As clsDsPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID
        Dim strSql As String = _
               "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID"
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            ' This runs the same query as GetDataSet(intID) and fills the same typed dataset
            ' table.
            cmd.Parameters.AddWithValue("@ID", intID)
            Using adp As New SqlDataAdapter(cmd)
              ds = New clsDsPosBarcodeFormats
              adp.Fill(ds, "PosBarcodeFormats")
            End Using
          End Using
          cnt.Close()
        End Using
        ' ========================================================

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetRecord" & _
             ": Error retrieving data from table ""PosBarcodeFormats"": " & _
             ex.Message, ex)
      End Try
      Return ds
    End Using
  End Function

  ' Returns a strongly-typed DataSet from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataSet from table PosBarcodeFormats 
  ''' with the parameters filtered in the WHERE clause using
  ''' equals (=) operator.
  ''' </summary>
  Friend Shared Function GetRecord( _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats
    Using trc As New TraceObject
      Dim ds As clsDsPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [Column = Value] AND ...
        Dim lst As New List(Of String)
        Dim strSql As String = _
              "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

        For Each param In aspParams
          If Not param.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
              "Parameter name missing leading '@'. Parameter: " & _
              param.ParameterName)
          End If
          ' Nothing here limits the result to one row, so every matching row comes back. String
          ' values are compared with "=", so wildcards are matched literally.
          lst.Add("[" & _
               param.ParameterName.Trim(New Char() {CChar("@")}) & _
               "] = " & param.ParameterName)
        Next
        If lst.Count > 0 Then
          strSql &= " WHERE " & Join(lst.ToArray(), " AND ")
        End If
        ' ========================================================

        ' Execute
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            ' The caller's SqlParameter objects are attached directly, and each may belong to only
            ' one command's collection at a time.
            cmd.Parameters.AddRange(aspParams)
            Using adp As New SqlDataAdapter(cmd)
              ds = New clsDsPosBarcodeFormats
              adp.Fill(ds, "PosBarcodeFormats")
            End Using
          End Using
          cnt.Close()
        End Using

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetRecord" & _
             ": Error retrieving data from table ""PosBarcodeFormats"": " & _
             ex.Message, ex)
      End Try
      Return ds
    End Using
  End Function

  ' Returns a strongly-typed DataSet from table PosBarcodeFormats
  ''' <summary>
  ''' Returns a strongly-typed DataSet from table PosBarcodeFormats 
  ''' with the parameters filtered in the WHERE clause using
  ''' the LIKE operator for string values and equals (=) otherwise.
  ''' </summary>
  Friend Shared Function GetRecordLike( _
        ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats
    Using trc As New TraceObject
      Dim ds As clsDsPosBarcodeFormats
      Try
        ' ========================================================
        ' SQL: SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [Column LIKE Value] AND ...
        Dim lst As New List(Of String)
        Dim strSql As String = _
              "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

        For Each param In aspParams
          If Not param.ParameterName.StartsWith("@") Then
            Throw New ApplicationException( _
              "Parameter name missing leading '@'. Parameter: " & _
              param.ParameterName)
          End If
          ' Use LIKE operator when filtering string columns.
          If (TypeOf param.Value Is String) Then
            ' String values use LIKE, so "%" and "_" act as wildcards. Nothing limits the result
            ' to one row.
            lst.Add("[" & _
               param.ParameterName.Trim(New Char() {CChar("@")}) & _
               "] LIKE " & param.ParameterName)
          Else
            lst.Add("[" & _
               param.ParameterName.Trim(New Char() {CChar("@")}) & _
               "] = " & param.ParameterName)
          End If
        Next
        If lst.Count > 0 Then
          strSql &= " WHERE " & Join(lst.ToArray(), " AND ")
        End If
        ' ========================================================

        ' Execute
        Using cnt As New SqlConnection(g_strConnectionString)
          cnt.Open()
          Using cmd As New SqlCommand(strSql, cnt)
            cmd.CommandTimeout = 60
            ' The caller's SqlParameter objects are attached directly, and each may belong to only
            ' one command's collection at a time.
            cmd.Parameters.AddRange(aspParams)
            Using adp As New SqlDataAdapter(cmd)
              ds = New clsDsPosBarcodeFormats
              ' The table name must match the typed dataset's table; otherwise Fill adds an
              ' untyped table and leaves the typed one empty.
              adp.Fill(ds, "PosBarcodeFormats")
            End Using
          End Using
          cnt.Close()
        End Using

      Catch exThread As System.Threading.ThreadAbortException
        trc.Exception(exThread)
        Throw
      Catch ex As Exception
        trc.Exception(ex)
        Throw New ApplicationException("clsDbPosBarcodeFormats.GetRecord" & _
             ": Error retrieving data from table ""PosBarcodeFormats"": " & _
             ex.Message, ex)
      End Try
      Return ds
    End Using
  End Function

End Class
