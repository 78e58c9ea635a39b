' Reads and writes rows of the xDBSynch table through ADO.NET, each member being a Shared routine
' of the partial class. The readers open and close their own connection from g_strConnectionString
' and fill a clsDtxDBSynch, returning either the whole table or only its first row. The Update
' overloads instead run on a connection the caller supplies and has already opened, three of them
' inside the caller's transaction, so the caller decides when several writes become permanent.
' Every method wraps its work in a TraceObject and reports any exception to it. It then rethrows
' ThreadAbortException unchanged and wraps everything else in an ApplicationException that keeps
' the original as InnerException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public NotInheritable Class clsDbxDBSynch

#Region " Select "

  ''' <summary>
  ''' Returns every row of xDBSynch in whatever order the server produces; an empty table gives an
  ''' empty clsDtxDBSynch, not Nothing.
  ''' </summary>
  Friend Shared Function GetDataTable() As clsDbxDBSynch.clsDtxDBSynch
    Using otiTracer As New TraceObject
      ' Declared outside the Try so it can be returned after it; every failure path leaves by a
      ' Throw, so the Return is reached only once Fill has run.
      Dim dt As clsDtxDBSynch
      Try

        Dim strSQL As String

        strSQL = "SELECT " _
          & "[DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " _
          & "FROM [xDBSynch]"

        ' Each reader opens its own connection from the shared g_strConnectionString and disposes
        ' it on exit, so the caller supplies no connection.
        Using scConnection As New SqlConnection( _
          connectionString:=g_strConnectionString)

          scConnection.Open()

          Using scCommand As New SqlCommand( _
            cmdText:=strSQL, connection:=scConnection)

            ' Sixty seconds, the same limit set on every command in this file.
            scCommand.CommandTimeout = 60

            Using sdaAdapter As New SqlDataAdapter( _
              selectCommand:=scCommand)

              dt = New clsDtxDBSynch

              ' The connection is already open, so Fill uses it and leaves it open; the rows land
              ' in the typed table, so callers get clsDrxDBSynch rows.
              sdaAdapter.Fill(dataTable:=dt)

            End Using

          End Using

          scConnection.Close()

        End Using

      Catch ex As ThreadAbortException

        ' ThreadAbortException has its own handler so the general handler below does not wrap it;
        ' it is traced and rethrown with Throw, which keeps the original stack.
        otiTracer.Exception(ex)
        Throw

      Catch ex As Exception

        otiTracer.Exception(ex)

        ' Any other failure, such as a SQL error or a timeout, is traced and replaced by an
        ' ApplicationException whose message carries the original text and whose InnerException
        ' holds the original.
        Throw New ApplicationException( _
          message:="clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " _
          & ex.Message, innerException:=ex)

      End Try
      Return dt
    End Using
  End Function

  ''' <summary>
  ''' Same query as GetDataTable, with strOrderBy appended verbatim after ORDER BY, so it must name
  ''' real columns of xDBSynch or the server rejects the statement.
  ''' </summary>
  Friend Shared Function GetDataTableSort( _
    ByVal strOrderBy As String) As clsDbxDBSynch.clsDtxDBSynch
    Using otiTracer As New TraceObject
      Dim dt As clsDtxDBSynch
      Try

        Dim strSQL As String

        ' Accepts only a comma-separated list of word-character column names, each optionally
        ' bracketed and followed by ASC or DESC, ignoring case. For example, '[DBSynchSiteName]
        ' DESC, DBSynchURL' passes, while an empty string, a quoted value or a semicolon fails. A
        ' Nothing argument makes Regex.IsMatch throw.
        If Not Regex.IsMatch(strOrderBy, "^\s*\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
          ' Thrown inside the Try, so the general catch wraps it again and callers see the 'Error
          ' retrieving data' prefix in front of this message.
          Throw New ApplicationException( _
            message:="Invalid sort expression: " & strOrderBy)
        End If

        strSQL = "SELECT " _
          & "[DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " _
          & "FROM [xDBSynch] " _
          & "ORDER BY " & strOrderBy

        Using scConnection As New SqlConnection( _
          connectionString:=g_strConnectionString)

          scConnection.Open()

          Using scCommand As New SqlCommand( _
            cmdText:=strSQL, connection:=scConnection)

            scCommand.CommandTimeout = 60

            Using sdaAdapter As New SqlDataAdapter( _
              selectCommand:=scCommand)

              dt = New clsDtxDBSynch

              sdaAdapter.Fill(dataTable:=dt)

            End Using

          End Using

          scConnection.Close()

        End Using

      Catch ex As ThreadAbortException

        otiTracer.Exception(ex)
        Throw

      Catch ex As Exception

        otiTracer.Exception(ex)

        Throw New ApplicationException( _
          message:="clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " _
          & ex.Message, innerException:=ex)

      End Try
      Return dt
    End Using
  End Function

#End Region ' Select

#Region " Update "

  ''' <summary>
  ''' Overwrites all five non-key columns of the row whose DBSynchID matches. An unknown ID updates
  ''' nothing and raises no error, because the affected-row count is discarded. scConnection must
  ''' already be open, since this method neither opens nor closes it.
  ''' </summary>
  Friend Shared Sub Update( _
    ByVal scConnection As SqlConnection, _
    ByVal guidDBSynchID As System.Guid, _
    ByVal strDBSynchSiteName As String, _
    ByVal strDBSynchURL As String, _
    ByVal blnDBSynchIsClient As Nullable(Of Boolean), _
    ByVal blnDBSynchIsActive As Nullable(Of Boolean), _
    ByVal strDBSynchPassword As String)
    Using otiTracer As New TraceObject
      Try

        Dim strSQL As String

        strSQL = "UPDATE [xDBSynch] SET " _
          & "[DBSynchSiteName] = @DBSynchSiteName, " _
          & "[DBSynchURL] = @DBSynchURL, " _
          & "[DBSynchIsClient] = @DBSynchIsClient, " _
          & "[DBSynchIsActive] = @DBSynchIsActive, " _
          & "[DBSynchPassword] = @DBSynchPassword " _
          & "WHERE [DBSynchID] = @DBSynchID"

        Using scCommand As New SqlCommand( _
          cmdText:=strSQL, connection:=scConnection)

          scCommand.CommandTimeout = 60

          ' The key parameter is always added with an explicit UniqueIdentifier type, so the WHERE
          ' placeholder is always bound.
          scCommand.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = guidDBSynchID

          ' Nothing is mapped to DBNull.Value so the column is set to SQL NULL; an empty string is
          ' sent as an empty string, not as NULL.
          If strDBSynchSiteName Is Nothing Then
            scCommand.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = strDBSynchSiteName
          End If
          If strDBSynchURL Is Nothing Then
            scCommand.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = strDBSynchURL
          End If
          ' A Nullable(Of Boolean) with no value is sent as NULL, while True or False go to the
          ' bit column as 1 or 0.
          If blnDBSynchIsClient Is Nothing Then
            scCommand.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = blnDBSynchIsClient
          End If
          If blnDBSynchIsActive Is Nothing Then
            scCommand.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = blnDBSynchIsActive
          End If
          If strDBSynchPassword Is Nothing Then
            scCommand.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = strDBSynchPassword
          End If

          ' Runs on the caller's connection; how many rows changed is not checked.
          scCommand.ExecuteNonQuery()

        End Using

      Catch ex As ThreadAbortException

        otiTracer.Exception(ex)
        Throw

      Catch ex As Exception

        otiTracer.Exception(ex)

        Throw New ApplicationException( _
          message:="clsDbxDBSynch.Update: Error updating record in table ""xDBSynch"": " _
          & ex.Message, innerException:=ex)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Takes every value, key included, from the typed row by the FieldName* column names. A field
  ''' holding DBNull is therefore written as NULL without the per-field checks of the discrete
  ''' overload.
  ''' </summary>
  Friend Shared Sub Update( _
    ByVal scConnection As SqlConnection, _
    ByVal drRow As clsDbxDBSynch.clsDrxDBSynch)
    Using otiTracer As New TraceObject
      Try

        Dim strSQL As String

        strSQL = "UPDATE [xDBSynch] SET " _
          & "[DBSynchSiteName] = @DBSynchSiteName, " _
          & "[DBSynchURL] = @DBSynchURL, " _
          & "[DBSynchIsClient] = @DBSynchIsClient, " _
          & "[DBSynchIsActive] = @DBSynchIsActive, " _
          & "[DBSynchPassword] = @DBSynchPassword " _
          & "WHERE [DBSynchID] = @DBSynchID"

        Using scCommand As New SqlCommand( _
          cmdText:=strSQL, connection:=scConnection)

          scCommand.CommandTimeout = 60

          ' The key also comes from the row, so a row whose DBSynchID was changed in memory
          ' targets the record with the new ID.
          scCommand.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameDBSynchID)
          scCommand.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchSiteName)
          scCommand.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchURL)
          scCommand.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = drRow(FieldNameDBSynchIsClient)
          scCommand.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = drRow(FieldNameDBSynchIsActive)
          scCommand.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchPassword)

          scCommand.ExecuteNonQuery()

        End Using

      Catch ex As ThreadAbortException

        otiTracer.Exception(ex)
        Throw

      Catch ex As Exception

        otiTracer.Exception(ex)

        Throw New ApplicationException( _
          message:="clsDbxDBSynch.Update: Error updating record in table ""xDBSynch"": " _
          & ex.Message, innerException:=ex)

      End Try
    End Using
  End Sub

  Friend Shared Sub Update( _
    ByVal scConnection As SqlConnection, _
    ByVal guidDBSynchID As System.Guid, _
    ByVal ParamArray aspParams() As SqlParameter)
    Using otiTracer As New TraceObject
      Dim strSQL As String
      Dim alstrParamNames As New List(Of String)
      Try

        For Each spParam As SqlParameter In aspParams
          ' A name without @ is rejected before any SQL is built, and the general catch below then
          ' wraps that exception.
          If Not spParam.ParameterName.StartsWith(value:="@") Then
            Throw New ApplicationException( _
              message:="Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' TrimStart removes every leading @, so '@@X' also becomes [X], while the placeholder
          ' keeps the full name.
          alstrParamNames.Add( _
            item:="[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
        Next
        ' The assignments are joined with commas. With no parameters the SET list is empty, the
        ' server rejects the statement, and the caller receives the wrapped ApplicationException.
        strSQL = "UPDATE [xDBSynch] SET " _
          & String.Join(", ", alstrParamNames.ToArray) _
          & " WHERE [DBSynchID] = @DBSynchID"

        Using scCommand As New SqlCommand( _
          cmdText:=strSQL, connection:=scConnection)

          scCommand.CommandTimeout = 60

          ' The method adds @DBSynchID itself, so callers pass the key as guidDBSynchID rather
          ' than in aspParams.
          scCommand.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = guidDBSynchID
          ' The caller's own SqlParameter objects are attached to this command's collection, and
          ' ADO.NET refuses a parameter already held by another command's collection, so each call
          ' needs fresh parameter objects.
          scCommand.Parameters.AddRange(values:=aspParams)

          scCommand.ExecuteNonQuery()

        End Using

      Catch ex As ThreadAbortException

        otiTracer.Exception(ex)
        Throw

      Catch ex As Exception

        otiTracer.Exception(ex)

        Throw New ApplicationException( _
          message:="clsDbxDBSynch.Update: Error updating record in table ""xDBSynch"": " _
          & ex.Message, innerException:=ex)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Same as the first discrete-value overload, but the command runs inside stTransaction, so the
  ''' change becomes permanent only when the caller commits.
  ''' </summary>
  Friend Shared Sub Update( _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction, _
    ByVal guidDBSynchID As System.Guid, _
    ByVal strDBSynchSiteName As String, _
    ByVal strDBSynchURL As String, _
    ByVal blnDBSynchIsClient As Nullable(Of Boolean), _
    ByVal blnDBSynchIsActive As Nullable(Of Boolean), _
    ByVal strDBSynchPassword As String)
    Using otiTracer As New TraceObject
      Try

        Dim strSQL As String

        strSQL = "UPDATE [xDBSynch] SET " _
          & "[DBSynchSiteName] = @DBSynchSiteName, " _
          & "[DBSynchURL] = @DBSynchURL, " _
          & "[DBSynchIsClient] = @DBSynchIsClient, " _
          & "[DBSynchIsActive] = @DBSynchIsActive, " _
          & "[DBSynchPassword] = @DBSynchPassword " _
          & "WHERE [DBSynchID] = @DBSynchID"

        ' A command on a connection with a pending local transaction must carry that transaction
        ' or execution throws, so stTransaction has to belong to scConnection.
        Using scCommand As New SqlCommand( _
          cmdText:=strSQL, connection:=scConnection, transaction:=stTransaction)

          scCommand.CommandTimeout = 60

          scCommand.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = guidDBSynchID

          If strDBSynchSiteName Is Nothing Then
            scCommand.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = strDBSynchSiteName
          End If
          If strDBSynchURL Is Nothing Then
            scCommand.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = strDBSynchURL
          End If
          If blnDBSynchIsClient Is Nothing Then
            scCommand.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = blnDBSynchIsClient
          End If
          If blnDBSynchIsActive Is Nothing Then
            scCommand.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = blnDBSynchIsActive
          End If
          If strDBSynchPassword Is Nothing Then
            scCommand.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = DBNull.Value
          Else
            scCommand.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = strDBSynchPassword
          End If

          scCommand.ExecuteNonQuery()

        End Using

      Catch ex As ThreadAbortException

        otiTracer.Exception(ex)
        Throw

      Catch ex As Exception

        otiTracer.Exception(ex)

        Throw New ApplicationException( _
          message:="clsDbxDBSynch.Update: Error updating record in table ""xDBSynch"": " _
          & ex.Message, innerException:=ex)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Row-based update inside stTransaction; values, key included, are read from drRow exactly as in
  ''' the row overload without a transaction.
  ''' </summary>
  Friend Shared Sub Update( _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction, _
    ByVal drRow As clsDbxDBSynch.clsDrxDBSynch)
    Using otiTracer As New TraceObject
      Try

        Dim strSQL As String

        strSQL = "UPDATE [xDBSynch] SET " _
          & "[DBSynchSiteName] = @DBSynchSiteName, " _
          & "[DBSynchURL] = @DBSynchURL, " _
          & "[DBSynchIsClient] = @DBSynchIsClient, " _
          & "[DBSynchIsActive] = @DBSynchIsActive, " _
          & "[DBSynchPassword] = @DBSynchPassword " _
          & "WHERE [DBSynchID] = @DBSynchID"

        Using scCommand As New SqlCommand( _
          cmdText:=strSQL, connection:=scConnection, transaction:=stTransaction)

          scCommand.CommandTimeout = 60

          scCommand.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameDBSynchID)
          scCommand.Parameters.Add("@DBSynchSiteName", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchSiteName)
          scCommand.Parameters.Add("@DBSynchURL", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchURL)
          scCommand.Parameters.Add("@DBSynchIsClient", SqlDbType.Bit).Value = drRow(FieldNameDBSynchIsClient)
          scCommand.Parameters.Add("@DBSynchIsActive", SqlDbType.Bit).Value = drRow(FieldNameDBSynchIsActive)
          scCommand.Parameters.Add("@DBSynchPassword", SqlDbType.NVarChar).Value = drRow(FieldNameDBSynchPassword)

          scCommand.ExecuteNonQuery()

        End Using

      Catch ex As ThreadAbortException

        otiTracer.Exception(ex)
        Throw

      Catch ex As Exception

        otiTracer.Exception(ex)

        Throw New ApplicationException( _
          message:="clsDbxDBSynch.Update: Error updating record in table ""xDBSynch"": " _
          & ex.Message, innerException:=ex)

      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Partial update inside stTransaction. The SET list is built from aspParams by the same name
  ''' rules as the overload without a transaction, with the same failure when the array is empty.
  ''' </summary>
  Friend Shared Sub Update( _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction, _
    ByVal guidDBSynchID As System.Guid, _
    ByVal ParamArray aspParams() As SqlParameter)
    Using otiTracer As New TraceObject
      Dim strSQL As String
      Dim alstrParamNames As New List(Of String)
      Try

        For Each spParam As SqlParameter In aspParams
          If Not spParam.ParameterName.StartsWith(value:="@") Then
            Throw New ApplicationException( _
              message:="Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          alstrParamNames.Add( _
            item:="[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
        Next
        strSQL = "UPDATE [xDBSynch] SET " _
          & String.Join(", ", alstrParamNames.ToArray) _
          & " WHERE [DBSynchID] = @DBSynchID"

        Using scCommand As New SqlCommand( _
          cmdText:=strSQL, connection:=scConnection, transaction:=stTransaction)

          scCommand.CommandTimeout = 60

          scCommand.Parameters.Add("@DBSynchID", SqlDbType.UniqueIdentifier).Value = guidDBSynchID
          ' As above, attaching these parameter objects ties them to this command's collection.
          scCommand.Parameters.AddRange(values:=aspParams)

          scCommand.ExecuteNonQuery()

        End Using

      Catch ex As ThreadAbortException

        otiTracer.Exception(ex)
        Throw

      Catch ex As Exception

        otiTracer.Exception(ex)

        Throw New ApplicationException( _
          message:="clsDbxDBSynch.Update: Error updating record in table ""xDBSynch"": " _
          & ex.Message, innerException:=ex)

      End Try
    End Using
  End Sub

#End Region ' Update

#Region " Get Data Row "

  ''' <summary>
  ''' Returns the first row of the unfiltered query, or Nothing when xDBSynch is empty. There is no
  ''' ORDER BY, so when several rows exist the server decides which comes first.
  ''' </summary>
  Friend Shared Function GetDataRow() As clsDbxDBSynch.clsDrxDBSynch
    Using otiTracer As New TraceObject
      ' Starts as Nothing, so a query with no rows returns Nothing instead of failing.
      Dim drReturn As clsDbxDBSynch.clsDrxDBSynch = Nothing
      Try

        Dim strSQL As String

        strSQL = "SELECT " _
          & "[DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " _
          & "FROM [xDBSynch]"

        Using scConnection As New SqlConnection( _
          connectionString:=g_strConnectionString)

          scConnection.Open()

          Using scCommand As New SqlCommand( _
            cmdText:=strSQL, connection:=scConnection)

            scCommand.CommandTimeout = 60

            Using sdaAdapter As New SqlDataAdapter( _
              selectCommand:=scCommand)

              ' The table is disposed when this block ends, but the row taken from it is still
              ' handed back.
              Using dt As New clsDtxDBSynch

                sdaAdapter.Fill(dataTable:=dt)

                If dt.Rows.Count > 0 Then
                  ' DirectCast relies on the typed table producing clsDrxDBSynch rows; any rows
                  ' after the first are ignored.
                  drReturn = DirectCast(dt.Rows(0), clsDrxDBSynch)
                End If

              End Using

            End Using

          End Using

          scConnection.Close()

        End Using

      Catch ex As ThreadAbortException

        otiTracer.Exception(ex)
        Throw

      Catch ex As Exception

        otiTracer.Exception(ex)

        Throw New ApplicationException( _
          message:="clsDbxDBSynch.GetDataRow: Error retrieving data from table ""xDBSynch"": " _
          & ex.Message, innerException:=ex)

      End Try
      Return drReturn
    End Using
  End Function

  ''' <summary>
  ''' Filters by equality on each parameter, joined with AND, and returns the first match or
  ''' Nothing. With no parameters no WHERE is added, and it behaves like the parameterless
  ''' GetDataRow.
  ''' </summary>
  Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDbxDBSynch.clsDrxDBSynch
    Using otiTracer As New TraceObject
      Dim drReturn As clsDbxDBSynch.clsDrxDBSynch = Nothing
      Try

        Dim strSQL As String
        Dim spParam As SqlParameter
        Dim alstrParamNames As New List(Of String)

        strSQL = "SELECT " _
          & "[DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " _
          & "FROM [xDBSynch]"

        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' Trim, unlike the TrimStart used in Update, strips @ from both ends of the name, so
          ' '@DBSynchURL' gives '[DBSynchURL] = @DBSynchURL'.
          alstrParamNames.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next spParam
        If alstrParamNames.Count > 0 Then
          ' Two parameters give, for example, ' WHERE [DBSynchSiteName] = @DBSynchSiteName AND
          ' [DBSynchIsActive] = @DBSynchIsActive'. A DBNull value compared with = matches no rows
          ' under the default ANSI_NULLS setting.
          strSQL &= " WHERE " & Join(alstrParamNames.ToArray, " AND ")
        End If

        Using scConnection As New SqlConnection( _
          connectionString:=g_strConnectionString)

          scConnection.Open()

          Using scCommand As New SqlCommand( _
            cmdText:=strSQL, connection:=scConnection)

            scCommand.CommandTimeout = 60

            ' The caller's parameters supply the values for the placeholders built above.
            scCommand.Parameters.AddRange(values:=aspParams)

            Using sdaAdapter As New SqlDataAdapter( _
              selectCommand:=scCommand)

              Using dt As New clsDtxDBSynch

                sdaAdapter.Fill(dataTable:=dt)

                If dt.Rows.Count > 0 Then
                  drReturn = DirectCast(dt.Rows(0), clsDrxDBSynch)
                End If

              End Using

            End Using

          End Using

          scConnection.Close()

        End Using

      Catch ex As ThreadAbortException

        otiTracer.Exception(ex)
        Throw

      Catch ex As Exception

        otiTracer.Exception(ex)

        Throw New ApplicationException( _
          message:="clsDbxDBSynch.GetDataRow: Error retrieving data from table ""xDBSynch"": " _
          & ex.Message, innerException:=ex)

      End Try
      Return drReturn
    End Using
  End Function

  ''' <summary>
  ''' Like the ParamArray GetDataRow, except that string-valued parameters are compared with LIKE,
  ''' so the caller puts any wildcards in the value itself. For example, 'North%' matches every site
  ''' name starting with North, and a string without wildcards acts as equality.
  ''' </summary>
  Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDbxDBSynch.clsDrxDBSynch
    Using otiTracer As New TraceObject
      Dim drReturn As clsDbxDBSynch.clsDrxDBSynch = Nothing
      Try

        Dim strSQL As String
        Dim spParam As SqlParameter
        Dim alstrParamNames As New List(Of String)

        strSQL = "SELECT " _
          & "[DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " _
          & "FROM [xDBSynch]"

        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          ' The operator depends on the runtime type of Value: a String selects LIKE, while a
          ' Guid, Boolean, DBNull or Nothing selects =.
          If TypeOf spParam.Value Is String Then
            alstrParamNames.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
          Else
            alstrParamNames.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          End If
        Next spParam
        If alstrParamNames.Count > 0 Then
          ' Conditions are ANDed, so every parameter must match for a row to qualify.
          strSQL &= " WHERE " & Join(alstrParamNames.ToArray, " AND ")
        End If

        Using scConnection As New SqlConnection( _
          connectionString:=g_strConnectionString)

          scConnection.Open()

          Using scCommand As New SqlCommand( _
            cmdText:=strSQL, connection:=scConnection)

            scCommand.CommandTimeout = 60

            scCommand.Parameters.AddRange(values:=aspParams)

            Using sdaAdapter As New SqlDataAdapter( _
              selectCommand:=scCommand)

              Using dt As New clsDtxDBSynch

                sdaAdapter.Fill(dataTable:=dt)

                If dt.Rows.Count > 0 Then
                  drReturn = DirectCast(dt.Rows(0), clsDrxDBSynch)
                End If

              End Using

            End Using

          End Using

          scConnection.Close()

        End Using

      Catch ex As ThreadAbortException

        otiTracer.Exception(ex)
        Throw

      Catch ex As Exception

        otiTracer.Exception(ex)

        Throw New ApplicationException( _
          message:="clsDbxDBSynch.GetDataRow: Error retrieving data from table ""xDBSynch"": " _
          & ex.Message, innerException:=ex)

      End Try
      Return drReturn
    End Using
  End Function

  ''' <summary>
  ''' Looks up one row by its key and returns it, or Nothing when no row has that ID.
  ''' </summary>
  Friend Shared Function GetDataRow( _
      ByVal guidDBSynchID As System.Guid) As clsDbxDBSynch.clsDrxDBSynch
    Using otiTracer As New TraceObject
      Dim drReturn As clsDbxDBSynch.clsDrxDBSynch = Nothing
      Try

        Dim strSQL As String

        strSQL = "SELECT " _
          & "[DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " _
          & "FROM [xDBSynch] " _
          & "WHERE [DBSynchID] = @DBSynchID"

        Using scConnection As New SqlConnection( _
          connectionString:=g_strConnectionString)

          scConnection.Open()

          Using scCommand As New SqlCommand( _
            cmdText:=strSQL, connection:=scConnection)

            scCommand.CommandTimeout = 60

            ' AddWithValue infers the UniqueIdentifier type from the Guid value.
            scCommand.Parameters.AddWithValue( _
              parameterName:="@DBSynchID", value:=guidDBSynchID)

            Using sdaAdapter As New SqlDataAdapter( _
              selectCommand:=scCommand)

              Using dt As New clsDtxDBSynch

                sdaAdapter.Fill(dataTable:=dt)

                If dt.Rows.Count > 0 Then
                  drReturn = DirectCast(dt.Rows(0), clsDrxDBSynch)
                End If

              End Using

            End Using

          End Using

          scConnection.Close()

        End Using

      Catch ex As ThreadAbortException

        otiTracer.Exception(ex)
        Throw

      Catch ex As Exception

        otiTracer.Exception(ex)

        Throw New ApplicationException( _
          message:="clsDbxDBSynch.GetDataRow: Error retrieving data from table ""xDBSynch"": " _
          & ex.Message, innerException:=ex)

      End Try
      Return drReturn
    End Using
  End Function

#End Region ' Get Data Row

End Class
