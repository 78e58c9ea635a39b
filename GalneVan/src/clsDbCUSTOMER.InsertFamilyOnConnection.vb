' Inserts one row into the CUSTOMER table over a SqlConnection that the caller supplies, in four
' variants. Two variants take each column as an argument, and two read the columns from a
' clsDrCUSTOMER row. The variants also split on the key. One pair leaves fldCustomerID out so the
' database assigns it, then reads the new value back with SELECT @@Identity on the same
' connection. The other pair writes an explicit ID and reads nothing back. Each method runs inside
' a TraceObject, reports any exception to it, rethrows thread aborts unchanged and wraps every
' other failure in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbCUSTOMER

  ''' <summary>
  ''' Returns the ID that the database assigned to the new row. When an optional text column is
  ''' Nothing, or a nullable value has no value, the column becomes SQL NULL. An empty string is not
  ''' Nothing, so "" is stored as an empty string. The connection must already be open. The ID is
  ''' read by a second command, so it relies on the insert having run on this same connection just
  ''' before.
  ''' </summary>
  Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strfldCustomerCode As String, ByVal strfldCustomerName As String, ByVal strfldCustomerAddress As String, ByVal strfldCustomerCity As String, ByVal strfldCustomerState As String, ByVal strfldCustomerPostcode As String, ByVal strfldCustomerTel As String, ByVal strfldCustomerFax As String, ByVal strfldCustomerEmail As String, ByVal strfldCustomerWeb As String, ByVal strfldCustomerABN As String, ByVal strfldCustomerContact1 As String, ByVal strfldCustomerContact2 As String, ByVal blnfldCustomerActive As Nullable(Of Boolean), ByVal lngfldCustomerPoints As Nullable(Of Long)) As Long
    ' The trace object lives for the whole call and is disposed on every exit path, including the
    ' rethrows below.
    Using objTrace As New modPerformance.TraceObject()
      Dim lngResult As Long
      Try
        ' fldCustomerID is left out of the column list so the database generates it; the read-back
        ' at the end depends on that.
        Dim strSQL As String = "INSERT INTO [CUSTOMER] ([fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints]) VALUES (@fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints)"
        Using cmdInsert As New SqlCommand(strSQL, scConnection)
          ' Five seconds per command, instead of the SqlClient default of 30. A timeout raises a
          ' SqlException, which the general catch wraps.
          cmdInsert.CommandTimeout = 5
          ' Code and Name get no Nothing check, so this overload treats them as required. A
          ' Nothing value leaves the parameter without a value, and SqlClient then rejects the
          ' command as missing that parameter. VarChar parameters are added without a size, so
          ' SqlClient sizes each one from its value.
          cmdInsert.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
          cmdInsert.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
          ' Nothing is mapped to DBNull.Value because SqlClient does not send Nothing as NULL. The
          ' same pattern repeats for every optional text column below.
          If strfldCustomerAddress Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
          End If
          If strfldCustomerCity Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
          End If
          If strfldCustomerState Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
          End If
          If strfldCustomerPostcode Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
          End If
          If strfldCustomerTel Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
          End If
          If strfldCustomerFax Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
          End If
          If strfldCustomerEmail Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
          End If
          If strfldCustomerWeb Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
          End If
          If strfldCustomerABN Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
          End If
          If strfldCustomerContact1 Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
          End If
          If strfldCustomerContact2 Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
          End If
          ' HasValue is tested rather than Nothing. When a value is present, the Nullable boxes to
          ' a plain Boolean, which the Bit parameter accepts.
          If Not blnfldCustomerActive.HasValue Then
            cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
          End If
          ' Points get the same handling as a BigInt. For example, points with no value give NULL,
          ' while 0 is stored as 0.
          If Not lngfldCustomerPoints.HasValue Then
            cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
          End If
          ' The returned row count is ignored; a failed insert shows up only as an exception.
          cmdInsert.ExecuteNonQuery()
        End Using
        ' @@Identity is read with a separate command after the insert command is disposed. It
        ' reports the last identity value made on this connection, and SQL Server returns it as a
        ' decimal.
        Using cmdIdentity As New SqlCommand("SELECT @@Identity", scConnection)
          cmdIdentity.CommandTimeout = 5
          ' CLng turns that decimal into the Long result; for example, 42D becomes 42. If no
          ' identity value exists on the connection, the scalar is DBNull, CLng throws, and the
          ' failure is wrapped below.
          lngResult = CLng(cmdIdentity.ExecuteScalar())
        End Using
      Catch exAbort As ThreadAbortException
        ' Thread aborts are caught first so the general handler below never wraps them. The bare
        ' Throw rethrows the same exception after it is traced.
        objTrace.Exception(exAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        ' Every other failure is traced and rethrown as an ApplicationException. Its message names
        ' the method and the table and appends the original message, and the original exception is
        ' kept as InnerException.
        Throw New ApplicationException("clsDbCUSTOMER.Insert: Error inserting record to table ""CUSTOMER"": " & ex.Message, ex)
      End Try
      ' Reached only when both commands succeeded, so the result is always the ID that was read
      ' back.
      Return lngResult
    End Using
  End Function

  ''' <summary>
  ''' Inserts a row with an ID chosen by the caller and returns nothing, since the key is already
  ''' known. Null handling matches the overload above. If fldCustomerID is an identity column, SQL
  ''' Server refuses an explicit value unless IDENTITY_INSERT is on for the table in this session,
  ''' and this method does not turn it on.
  ''' </summary>
  Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldCustomerID As Long, ByVal strfldCustomerCode As String, ByVal strfldCustomerName As String, ByVal strfldCustomerAddress As String, ByVal strfldCustomerCity As String, ByVal strfldCustomerState As String, ByVal strfldCustomerPostcode As String, ByVal strfldCustomerTel As String, ByVal strfldCustomerFax As String, ByVal strfldCustomerEmail As String, ByVal strfldCustomerWeb As String, ByVal strfldCustomerABN As String, ByVal strfldCustomerContact1 As String, ByVal strfldCustomerContact2 As String, ByVal blnfldCustomerActive As Nullable(Of Boolean), ByVal lngfldCustomerPoints As Nullable(Of Long))
    Using objTrace As New modPerformance.TraceObject()
      Try
        ' This statement lists fldCustomerID, so the value in @fldCustomerID is stored as the key
        ' instead of a generated one.
        Dim strSQL As String = "INSERT INTO [CUSTOMER] ([fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints]) VALUES (@fldCustomerID, @fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints)"
        Using cmdInsert As New SqlCommand(strSQL, scConnection)
          cmdInsert.CommandTimeout = 5
          ' The ID is a plain Long and is always sent, so the key has no NULL case. If the column
          ' is unique, a value that already exists makes the insert fail.
          cmdInsert.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
          cmdInsert.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
          cmdInsert.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
          If strfldCustomerAddress Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
          End If
          If strfldCustomerCity Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
          End If
          If strfldCustomerState Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
          End If
          If strfldCustomerPostcode Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
          End If
          If strfldCustomerTel Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
          End If
          If strfldCustomerFax Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
          End If
          If strfldCustomerEmail Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
          End If
          If strfldCustomerWeb Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
          End If
          If strfldCustomerABN Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
          End If
          If strfldCustomerContact1 Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
          End If
          If strfldCustomerContact2 Is Nothing Then
            cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
          End If
          If Not blnfldCustomerActive.HasValue Then
            cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
          End If
          If Not lngfldCustomerPoints.HasValue Then
            cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
          Else
            cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
          End If
          ' No identity read follows, because the key came from the caller.
          cmdInsert.ExecuteNonQuery()
        End Using
      Catch exAbort As ThreadAbortException
        objTrace.Exception(exAbort)
        ' Same abort handling as above: the abort is traced, then rethrown unwrapped.
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        ' Wrapped the same way as in the returning overload, with the original kept as
        ' InnerException.
        Throw New ApplicationException("clsDbCUSTOMER.Insert: Error inserting record to table ""CUSTOMER"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Inserts the values held in drRow and writes the generated ID back into the same row, so the
  ''' caller gets the key without a return value. Values are taken from the row as they are, with no
  ''' Nothing-to-DBNull step, so whatever the row holds for a missing value is sent unchanged.
  ''' </summary>
  Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbCUSTOMER.clsDrCUSTOMER)
    Using objTrace As New modPerformance.TraceObject()
      Try
        ' Same column list as the first overload, without the ID, so the database assigns the key.
        Dim strSQL As String = "INSERT INTO [CUSTOMER] ([fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints]) VALUES (@fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints)"
        Using cmdInsert As New SqlCommand(strSQL, scConnection)
          cmdInsert.CommandTimeout = 5
          ' Each parameter takes the row's field by its name constant. The SqlDbType set here
          ' decides how SqlClient converts the value, so a row value of the wrong kind fails at
          ' execution and is wrapped below.
          cmdInsert.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCode)
          cmdInsert.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerName)
          cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerAddress)
          cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCity)
          cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerState)
          cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerPostcode)
          cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerTel)
          cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerFax)
          cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerEmail)
          cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerWeb)
          cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerABN)
          cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact1)
          cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact2)
          ' Active and Points take the same path as the text columns; for example, a DBNull in the
          ' row's Points field is sent as NULL.
          cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(FieldNamefldCustomerActive)
          cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerPoints)
          cmdInsert.ExecuteNonQuery()
        End Using
        Using cmdIdentity As New SqlCommand("SELECT @@Identity", scConnection)
          cmdIdentity.CommandTimeout = 5
          ' The identity value is stored in the row exactly as ExecuteScalar returns it, a
          ' decimal, without CLng, so any conversion to the ID field's type is left to the row's
          ' indexer. If the insert fails, this line never runs and the row's ID keeps its old
          ' value.
          drRow(FieldNamefldCustomerID) = cmdIdentity.ExecuteScalar()
        End Using
      Catch exAbort As ThreadAbortException
        objTrace.Exception(exAbort)
        Throw
      Catch ex As Exception
        objTrace.Exception(ex)
        ' The message names InsertAutoKeys, so failures here can be told apart from the parameter
        ' overloads in the exception text.
        Throw New ApplicationException("clsDbCUSTOMER.InsertAutoKeys: Error inserting record to table ""CUSTOMER"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

  ''' <summary>
  ''' Inserts drRow's values, including its own fldCustomerID, and changes nothing in the row. It is
  ''' the row-based counterpart of the explicit-ID Insert, with the same IDENTITY_INSERT condition
  ''' on the key.
  ''' </summary>
  Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbCUSTOMER.clsDrCUSTOMER)
    Using objTrace As New modPerformance.TraceObject()
      Try
        Dim strSQL As String = "INSERT INTO [CUSTOMER] ([fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints]) VALUES (@fldCustomerID, @fldCustomerCode, @fldCustomerName, @fldCustomerAddress, @fldCustomerCity, @fldCustomerState, @fldCustomerPostcode, @fldCustomerTel, @fldCustomerFax, @fldCustomerEmail, @fldCustomerWeb, @fldCustomerABN, @fldCustomerContact1, @fldCustomerContact2, @fldCustomerActive, @fldCustomerPoints)"
        Using cmdInsert As New SqlCommand(strSQL, scConnection)
          cmdInsert.CommandTimeout = 5
          ' The key is read from the row like any other field; if the row holds DBNull there, the
          ' command sends NULL for the ID.
          cmdInsert.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
          cmdInsert.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCode)
          cmdInsert.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerName)
          cmdInsert.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerAddress)
          cmdInsert.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerCity)
          cmdInsert.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerState)
          cmdInsert.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerPostcode)
          cmdInsert.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerTel)
          cmdInsert.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerFax)
          cmdInsert.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerEmail)
          cmdInsert.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerWeb)
          cmdInsert.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerABN)
          cmdInsert.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact1)
          cmdInsert.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(FieldNamefldCustomerContact2)
          cmdInsert.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(FieldNamefldCustomerActive)
          cmdInsert.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerPoints)
          ' Nothing is read back, since the row already holds its key.
          cmdInsert.ExecuteNonQuery()
        End Using
      Catch exAbort As ThreadAbortException
        objTrace.Exception(exAbort)
        Throw
      Catch ex As Exception
        ' Traced before wrapping, so the trace records the original exception rather than the
        ' ApplicationException.
        objTrace.Exception(ex)
        Throw New ApplicationException("clsDbCUSTOMER.Insert: Error inserting record to table ""CUSTOMER"": " & ex.Message, ex)
      End Try
    End Using
  End Sub

End Class
