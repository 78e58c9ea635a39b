' Reads rows of the PosReceipts table into a typed clsDtPosReceipts table or clsDsPosReceipts data
' set over a connection the caller supplies, always selecting the ReceiptName, ReceiptSortOrder
' and ReceiptXslt columns. The filtered variants turn each SqlParameter name into a bracketed
' column test, joined with AND, and the Like variants use LIKE for string values. The key variants
' bind a single @ReceiptName. The Sort variants append an ORDER BY that
' ValidatedPosReceiptsOrderBy must accept first. Each Get method runs its query through a
' SqlDataAdapter with a 60-second timeout and logs failures to a TraceObject, rethrowing a
' ThreadAbortException as it is and wrapping every other error, including the validation errors
' raised here, in an ApplicationException.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosReceipts

#Region " Select Methods "

  Friend Shared Function GetDataTable( _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter _
                    ) As clsDtPosReceipts
    ' The TraceObject is disposed when the method ends, after either Catch block has passed the
    ' exception to it.
    Using oTrace As New TraceObject()
      Try
        'Build query
        Dim colWhere As New List(Of String)
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
        For Each spParam As SqlParameter In aspParams
          ' Every name must start with "@" because the same name serves both as the SQL
          ' placeholder and, once stripped, as the column name. This throw happens inside the Try,
          ' so callers receive it wrapped by the generic Catch below.
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' Trim removes "@" from both ends of the name, so "@ReceiptName" becomes the column
          ' [ReceiptName]. Only the parameter's name enters the SQL text; its Value travels as a
          ' parameter.
          colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        ' Join puts AND only between tests, so a single parameter produces a WHERE clause with no
        ' AND in it.
        If colWhere.Count > 0 Then
          strSql &= " WHERE " & Join(colWhere.ToArray, " AND ")
        End If

        Using scmSelect As New SqlCommand(strSql, scConnection)
          ' The query gets 60 seconds before SqlClient raises a timeout, which the generic Catch
          ' then wraps.
          scmSelect.CommandTimeout = 60
          ' The caller's SqlParameter objects are added as they are. ADO.NET refuses a parameter
          ' that another command's collection still holds, so each call needs freshly created
          ' parameters.
          scmSelect.Parameters.AddRange(aspParams)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim dt As New clsDtPosReceipts
            ' Fill opens the connection itself when it is closed and closes it again afterwards.
            ' An already open connection is left open, so the caller decides the connection's
            ' lifetime.
            sdaSelect.Fill(dt)
            Return dt
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        ' A thread abort is logged and rethrown unchanged rather than wrapped, so the abort keeps
        ' its own exception type.
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        ' Other failures, such as a bad parameter name, a SQL error or a timeout, are wrapped with
        ' a message prefix and the table name, and the original is kept as InnerException.
        Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  ''' Uses the same filter construction as the ParamArray GetDataTable, adding an ORDER BY taken
  ''' from strOrderBy once ValidatedPosReceiptsOrderBy accepts it. The sort string comes first so
  ''' that the ParamArray can stay last.
  ''' </summary>
  Friend Shared Function GetDataTableSort( _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter _
                    ) As clsDtPosReceipts
    Using oTrace As New TraceObject()
      Try
        'Build query
        Dim colWhere As New List(Of String)
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If colWhere.Count > 0 Then
          strSql &= " WHERE " & Join(colWhere.ToArray, " AND ")
        End If
        ' ORDER BY is appended after any WHERE. A sort string that is Nothing or not accepted
        ' throws here, before any command is created, and reaches the caller wrapped.
        strSql &= " ORDER BY " & ValidatedPosReceiptsOrderBy(strOrderBy)

        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60
          scmSelect.Parameters.AddRange(aspParams)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim dt As New clsDtPosReceipts
            sdaSelect.Fill(dt)
            Return dt
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  Friend Shared Function GetDataTableLike( _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter _
                    ) As clsDtPosReceipts
    Using oTrace As New TraceObject()
      Try
        'Build query
        Dim colWhere As New List(Of String)
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          ' The test looks at Value, not SqlDbType, so a String value gets LIKE even for a numeric
          ' column. A value of Nothing or DBNull.Value is not a String and falls to the "="
          ' branch.
          If TypeOf (spParam.Value) Is String Then
            colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If colWhere.Count > 0 Then
          strSql &= " WHERE " & Join(colWhere.ToArray, " AND ")
        End If

        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60
          scmSelect.Parameters.AddRange(aspParams)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim dt As New clsDtPosReceipts
            sdaSelect.Fill(dt)
            Return dt
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  ''' Combines the LIKE-or-equals filter of GetDataTableLike with the validated ORDER BY of
  ''' GetDataTableSort, with the filter first in the SQL.
  ''' </summary>
  Friend Shared Function GetDataTableLikeSort( _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal ParamArray aspParams() As SqlParameter _
                    ) As clsDtPosReceipts
    Using oTrace As New TraceObject()
      Try
        'Build query
        Dim colWhere As New List(Of String)
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          If TypeOf (spParam.Value) Is String Then
            colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If colWhere.Count > 0 Then
          strSql &= " WHERE " & Join(colWhere.ToArray, " AND ")
        End If
        ' The sort clause follows the filter, giving for example "... WHERE [ReceiptName] LIKE
        ' @ReceiptName ORDER BY ReceiptSortOrder DESC".
        strSql &= " ORDER BY " & ValidatedPosReceiptsOrderBy(strOrderBy)

        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60
          scmSelect.Parameters.AddRange(aspParams)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim dt As New clsDtPosReceipts
            sdaSelect.Fill(dt)
            Return dt
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  Friend Shared Function GetDataTable( _
                        ByVal scConnection As SqlConnection, _
                        ByVal strReceiptName As System.String _
                    ) As clsDtPosReceipts
    Using oTrace As New TraceObject()
      Try
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"
        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60  'seconds
          ' AddWithValue infers the parameter type from the String passed in, so the name is sent
          ' as a Unicode string parameter.
          scmSelect.Parameters.AddWithValue("@ReceiptName", strReceiptName)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim dt As New clsDtPosReceipts
            sdaSelect.Fill(dt)
            Return dt
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  ''' Performs the same key lookup, with the validated sort string concatenated into the fixed SQL
  ''' before the command is built. An invalid sort therefore fails before any query runs.
  ''' </summary>
  Friend Shared Function GetDataTableSort( _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal strReceiptName As System.String _
                    ) As clsDtPosReceipts
    Using oTrace As New TraceObject()
      Try
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName ORDER BY " & ValidatedPosReceiptsOrderBy(strOrderBy)
        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60  'seconds
          scmSelect.Parameters.AddWithValue("@ReceiptName", strReceiptName)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim dt As New clsDtPosReceipts
            sdaSelect.Fill(dt)
            Return dt
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Reads every row, without a filter, into the typed data set. The ParamArray GetDataSet called
  ''' with no parameters builds the same SQL.
  ''' </summary>
  Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosReceipts
    Using oTrace As New TraceObject()
      Try
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60  'seconds
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim ds As New clsDsPosReceipts
            ' Passing a table name makes Fill put the rows into the data set's table called
            ' PosReceipts, creating that table if the data set has none by that name. Readers of
            ' the result should look the table up by this name.
            sdaSelect.Fill(ds, "PosReceipts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  Friend Shared Function GetDataSetSort( _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection _
                    ) As clsDsPosReceipts
    Using oTrace As New TraceObject()
      Try
        ' The sort string is validated before concatenation, so an invalid one raises an exception
        ' inside the Try and no command is run.
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] ORDER BY " & ValidatedPosReceiptsOrderBy(strOrderBy)
        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60  'seconds
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim ds As New clsDsPosReceipts
            sdaSelect.Fill(ds, "PosReceipts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Data-set counterpart of the ParamArray GetDataTable: the WHERE construction is the same, but
  ''' the rows land in the PosReceipts table of a new clsDsPosReceipts.
  ''' </summary>
  Friend Shared Function GetDataSet( _
                     ByVal scConnection As SqlConnection, _
                     ByVal ParamArray aspParams() As SqlParameter _
                    ) As clsDsPosReceipts
    Using oTrace As New TraceObject()
      Try
        'Build query
        Dim colWhere As New List(Of String)
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If colWhere.Count > 0 Then
          strSql &= " WHERE " & Join(colWhere.ToArray, " AND ")
        End If

        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60  'seconds
          scmSelect.Parameters.AddRange(aspParams)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim ds As New clsDsPosReceipts
            sdaSelect.Fill(ds, "PosReceipts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  ''' Adds a validated ORDER BY to the equality filter and fills the data set. strOrderBy leads the
  ''' argument list because a ParamArray must come last.
  ''' </summary>
  Friend Shared Function GetDataSetSort( _
                     ByVal strOrderBy As String, _
                     ByVal scConnection As SqlConnection, _
                     ByVal ParamArray aspParams() As SqlParameter _
                    ) As clsDsPosReceipts
    Using oTrace As New TraceObject()
      Try
        'Build query
        Dim colWhere As New List(Of String)
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If colWhere.Count > 0 Then
          strSql &= " WHERE " & Join(colWhere.ToArray, " AND ")
        End If
        strSql &= " ORDER BY " & ValidatedPosReceiptsOrderBy(strOrderBy)

        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60  'seconds
          scmSelect.Parameters.AddRange(aspParams)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim ds As New clsDsPosReceipts
            sdaSelect.Fill(ds, "PosReceipts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  Friend Shared Function GetDataSetLike( _
                     ByVal scConnection As SqlConnection, _
                     ByVal ParamArray aspParams() As SqlParameter _
                    ) As clsDsPosReceipts
    Using oTrace As New TraceObject()
      Try
        'Build query
        Dim colWhere As New List(Of String)
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          If TypeOf (spParam.Value) Is String Then
            colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If colWhere.Count > 0 Then
          strSql &= " WHERE " & Join(colWhere.ToArray, " AND ")
        End If

        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60  'seconds
          scmSelect.Parameters.AddRange(aspParams)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim ds As New clsDsPosReceipts
            sdaSelect.Fill(ds, "PosReceipts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  ''' Applies the LIKE-or-equals filter followed by a validated ORDER BY and returns the rows as a
  ''' data set.
  ''' </summary>
  Friend Shared Function GetDataSetLikeSort( _
                     ByVal strOrderBy As String, _
                     ByVal scConnection As SqlConnection, _
                     ByVal ParamArray aspParams() As SqlParameter _
                    ) As clsDsPosReceipts
    Using oTrace As New TraceObject()
      Try
        'Build query
        Dim colWhere As New List(Of String)
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          If TypeOf (spParam.Value) Is String Then
            colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            colWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next
        If colWhere.Count > 0 Then
          strSql &= " WHERE " & Join(colWhere.ToArray, " AND ")
        End If
        strSql &= " ORDER BY " & ValidatedPosReceiptsOrderBy(strOrderBy)

        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60  'seconds
          scmSelect.Parameters.AddRange(aspParams)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim ds As New clsDsPosReceipts
            sdaSelect.Fill(ds, "PosReceipts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Looks up a single receipt name and returns the rows as a data set. The SQL is fixed, and only
  ''' the name travels as a parameter.
  ''' </summary>
  Friend Shared Function GetDataSet( _
                          ByVal scConnection As SqlConnection, _
                          ByVal strReceiptName As System.String _
                    ) As clsDsPosReceipts
    Using oTrace As New TraceObject()
      Try
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"
        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60  'seconds
          scmSelect.Parameters.AddWithValue("@ReceiptName", strReceiptName)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim ds As New clsDsPosReceipts
            sdaSelect.Fill(ds, "PosReceipts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function
  ''' <summary>
  ''' Looks up a single receipt name with a validated ORDER BY and returns the rows as a data set.
  ''' </summary>
  Friend Shared Function GetDataSetSort( _
                          ByVal strOrderBy As String, _
                          ByVal scConnection As SqlConnection, _
                          ByVal strReceiptName As System.String _
                    ) As clsDsPosReceipts
    Using oTrace As New TraceObject()
      Try
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName ORDER BY " & ValidatedPosReceiptsOrderBy(strOrderBy)
        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60  'seconds
          scmSelect.Parameters.AddWithValue("@ReceiptName", strReceiptName)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim ds As New clsDsPosReceipts
            sdaSelect.Fill(ds, "PosReceipts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ''' <summary>
  ''' Runs the same query as the String overload of GetDataSet, differing only in the method name in
  ''' its error message. When no row matches, the PosReceipts table is left empty rather than an
  ''' error being raised.
  ''' </summary>
  Friend Shared Function GetRecord( _
                          ByVal scConnection As SqlConnection, _
                          ByVal strReceiptName As System.String _
                    ) As clsDsPosReceipts
    Using oTrace As New TraceObject()
      Try
        Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"
        Using scmSelect As New SqlCommand(strSql, scConnection)
          scmSelect.CommandTimeout = 60  'seconds
          scmSelect.Parameters.AddWithValue("@ReceiptName", strReceiptName)
          Using sdaSelect As New SqlDataAdapter(scmSelect)
            Dim ds As New clsDsPosReceipts
            sdaSelect.Fill(ds, "PosReceipts")
            Return ds
          End Using
        End Using
      Catch ex As Threading.ThreadAbortException
        oTrace.Exception(ex)
        Throw
      Catch ex As Exception
        oTrace.Exception(ex)
        Throw New ApplicationException("clsDbPosReceipts.GetRecord: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  'Accepts only a list of the table's columns, each optionally followed by ASC or DESC
  Private Shared Function ValidatedPosReceiptsOrderBy(ByVal strOrderBy As String) As String
    ' One sort term allows optional spaces, an optional PosReceipts prefix, one of the three
    ' selected column names with each bracket optional, and an optional ASC or DESC. The full
    ' pattern is anchored with ^ and $ and allows further terms only after commas. So
    ' "ReceiptSortOrder DESC, [ReceiptName]" passes, while "ReceiptName, 2" or an empty string
    ' fails.
    Dim strColumn As String = "\s*(\[?PosReceipts\]?\.)?\[?(ReceiptName|ReceiptSortOrder|ReceiptXslt)\]?(\s+(ASC|DESC))?\s*"
    ' Nothing is rejected before IsMatch, which would otherwise throw an ArgumentNullException.
    ' IgnoreCase lets a lower-case string such as "receiptname desc" through.
    If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^" & strColumn & "(," & strColumn & ")*$", RegexOptions.IgnoreCase) Then
      Throw New ApplicationException("Invalid sort order: " & strOrderBy)
    End If
    ' The accepted string is returned unchanged, so the caller's spacing, casing and brackets go
    ' into the SQL exactly as written.
    Return strOrderBy
  End Function

#End Region

End Class
