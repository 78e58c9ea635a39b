' Writes new rows into the SalesShift table with parameterized INSERT statements. Each insert
' comes in four forms: it takes either separate arguments or a clsDrSalesShift row, and it either
' lets the table generate fldSalesShiftID or sends an ID given by the caller. The four overloads
' without a connection argument open and close their own connection from g_strConnectionString.
' The overloads that take a SqlConnection run on a connection the caller has already opened and
' leave it open. Generated keys are read back with SELECT @@Identity on the same connection
' directly after the insert, and every failure is reported to a TraceObject before it is rethrown.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesShift

    ''' <summary>
    ''' Column names and SQL types of the SalesShift table, kept in pairs. The name constants are
    ''' the keys used to read and write clsDrSalesShift rows below. Each type matches the SqlDbType
    ''' given to the matching command parameter: BigInt for the Long ID, DateTime for the two dates,
    ''' Bit for the two flags and VarChar for the text columns.
    ''' </summary>
    Public Const FieldNamefldSalesShiftID As String = "fldSalesShiftID"
    Public Const FieldTypefldSalesShiftID As SqlDbType = SqlDbType.BigInt
    Public Const FieldNamefldSalesShiftOpenDate As String = "fldSalesShiftOpenDate"
    Public Const FieldTypefldSalesShiftOpenDate As SqlDbType = SqlDbType.DateTime
    Public Const FieldNamefldSalesShiftCloseDate As String = "fldSalesShiftCloseDate"
    Public Const FieldTypefldSalesShiftCloseDate As SqlDbType = SqlDbType.DateTime
    Public Const FieldNamefldSalesShiftClosed As String = "fldSalesShiftClosed"
    Public Const FieldTypefldSalesShiftClosed As SqlDbType = SqlDbType.Bit
    Public Const FieldNamefldSalesShiftComputerName As String = "fldSalesShiftComputerName"
    Public Const FieldTypefldSalesShiftComputerName As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldSalesShiftNote As String = "fldSalesShiftNote"
    Public Const FieldTypefldSalesShiftNote As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldSalesShiftExported As String = "fldSalesShiftExported"
    Public Const FieldTypefldSalesShiftExported As SqlDbType = SqlDbType.Bit

    ''' <summary>
    ''' Inserts a shift whose ID the table generates and returns that ID. The INSERT leaves
    ''' fldSalesShiftID out, and a second command on the same open connection fetches the new key. A
    ''' note of Nothing and an Exported argument without a value are both stored as SQL NULL. The
    ''' dates, the Closed flag and the computer name are always sent as given.
    ''' </summary>
    Friend Shared Function Insert(ByVal dtfldSalesShiftOpenDate As Date, ByVal dtfldSalesShiftCloseDate As Date, ByVal blnfldSalesShiftClosed As Boolean, ByVal strfldSalesShiftComputerName As String, ByVal strfldSalesShiftNote As String, ByVal blnfldSalesShiftExported As Nullable(Of Boolean)) As Long
        ' The TraceObject stays alive for the whole call, so either Catch block can report the
        ' exception to it before End Using disposes it.
        Using objPerformance As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [SalesShift] ([fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported]) VALUES (@fldSalesShiftOpenDate, @fldSalesShiftCloseDate, @fldSalesShiftClosed, @fldSalesShiftComputerName, @fldSalesShiftNote, @fldSalesShiftExported)"

                ' Declared outside the connection block so the value read inside it can still be
                ' returned after the connection has been disposed.
                Dim lngID As Long
                Using Connection As New SqlConnection(g_strConnectionString)
                    Connection.Open()

                    Using cmdData As New SqlCommand(strSql, Connection)
                        ' Gives each statement up to 60 seconds before ADO.NET cancels it and
                        ' throws, twice the default of 30 seconds.
                        cmdData.CommandTimeout = 60
                        cmdData.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = dtfldSalesShiftOpenDate
                        cmdData.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = dtfldSalesShiftCloseDate
                        cmdData.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = blnfldSalesShiftClosed
                        cmdData.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = strfldSalesShiftComputerName
                        ' A parameter whose Value is Nothing is treated by ADO.NET as not
                        ' supplied, and the command would fail. DBNull.Value must therefore be
                        ' sent to store NULL. An empty string is not Nothing, so it is stored as
                        ' an empty note and not as NULL.
                        If strfldSalesShiftNote Is Nothing Then
                            cmdData.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdData.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = strfldSalesShiftNote
                        End If
                        ' Exported is three-valued: True and False are stored as bits, and a
                        ' Nullable with no value becomes NULL through DBNull.Value. Assigning the
                        ' Nullable boxes only its Boolean, so the parameter receives a plain True
                        ' or False.
                        If Not blnfldSalesShiftExported.HasValue Then
                            cmdData.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdData.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = blnfldSalesShiftExported
                        End If
                        cmdData.ExecuteNonQuery()
                    End Using
                    ' @@Identity returns the last identity value generated in this connection's
                    ' session. It must therefore run on the same connection right after the
                    ' INSERT, before any other statement on that connection can produce a
                    ' different identity.
                    Using cmdData As New SqlCommand("SELECT @@Identity", Connection)
                        cmdData.CommandTimeout = 60
                        ' @@Identity comes back as a numeric value, which ExecuteScalar returns as
                        ' a Decimal. CLng turns it into a Long, so a new key of 42 comes back as
                        ' Decimal 42 and is returned as 42L. If no identity was produced, the
                        ' scalar is DBNull, CLng throws, and the error is wrapped by the general
                        ' Catch below.
                        lngID = CLng(cmdData.ExecuteScalar)
                    End Using
                    ' End Using also disposes and closes the connection, so it is released even
                    ' when an exception skips this line.
                    Connection.Close()
                End Using
                Return lngID

            Catch exp As System.Threading.ThreadAbortException
                ' A thread abort is reported and then rethrown unchanged, so callers see the
                ' original ThreadAbortException and not a wrapped one.
                objPerformance.Exception(exp)
                Throw
            Catch exp As Exception
                objPerformance.Exception(exp)
                ' Every other failure, such as a SqlException from a constraint or a timeout, is
                ' wrapped so that its message names this method and the table, with the original
                ' kept as InnerException. For example, a timeout becomes "clsDbSalesShift.Insert:
                ' Error inserting record to table "SalesShift": " followed by the original text.
                Throw New ApplicationException("clsDbSalesShift.Insert: Error inserting record to table ""SalesShift"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same insert as the auto-key form, but the caller supplies fldSalesShiftID, and nothing is
    ''' read back. A duplicate key, or a table that refuses explicit identity values, makes the
    ''' server throw. That error then arrives wrapped in an ApplicationException.
    ''' </summary>
    Friend Shared Sub Insert(ByVal lngfldSalesShiftID As Long, ByVal dtfldSalesShiftOpenDate As Date, ByVal dtfldSalesShiftCloseDate As Date, ByVal blnfldSalesShiftClosed As Boolean, ByVal strfldSalesShiftComputerName As String, ByVal strfldSalesShiftNote As String, ByVal blnfldSalesShiftExported As Nullable(Of Boolean))
        Using objPerformance As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [SalesShift] ([fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported]) VALUES (@fldSalesShiftID, @fldSalesShiftOpenDate, @fldSalesShiftCloseDate, @fldSalesShiftClosed, @fldSalesShiftComputerName, @fldSalesShiftNote, @fldSalesShiftExported)"

                Using Connection As New SqlConnection(g_strConnectionString)
                    Connection.Open()

                    Using cmdData As New SqlCommand(strSql, Connection)
                        cmdData.CommandTimeout = 60
                        ' The Long ID maps straight onto the BigInt column, so every Long value
                        ' fits without conversion.
                        cmdData.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                        cmdData.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = dtfldSalesShiftOpenDate
                        cmdData.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = dtfldSalesShiftCloseDate
                        cmdData.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = blnfldSalesShiftClosed
                        cmdData.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = strfldSalesShiftComputerName
                        ' The same NULL handling as the generated-key form: a note of Nothing
                        ' becomes NULL, and an empty string is kept as an empty string.
                        If strfldSalesShiftNote Is Nothing Then
                            cmdData.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdData.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = strfldSalesShiftNote
                        End If
                        If Not blnfldSalesShiftExported.HasValue Then
                            cmdData.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdData.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = blnfldSalesShiftExported
                        End If
                        cmdData.ExecuteNonQuery()
                    End Using

                    Connection.Close()
                End Using

            Catch exp As System.Threading.ThreadAbortException
                objPerformance.Exception(exp)
                Throw
            Catch exp As Exception
                objPerformance.Exception(exp)
                Throw New ApplicationException("clsDbSalesShift.Insert: Error inserting record to table ""SalesShift"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the values held in a clsDrSalesShift row, lets the table generate the key, and
    ''' writes that key back into the row's ID field. The caller's row object is changed in place,
    ''' so the caller sees the new ID after the call without a return value.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrSalesShift)
        Using objPerformance As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [SalesShift] ([fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported]) VALUES (@fldSalesShiftOpenDate, @fldSalesShiftCloseDate, @fldSalesShiftClosed, @fldSalesShiftComputerName, @fldSalesShiftNote, @fldSalesShiftExported)"

                Using Connection As New SqlConnection(g_strConnectionString)
                    Connection.Open()

                    Using cmdData As New SqlCommand(strSql, Connection)
                        cmdData.CommandTimeout = 60
                        ' Values are read from the row by column name and passed as they are, with
                        ' no null checks. Whatever the row's indexer returns for an empty column,
                        ' such as DBNull.Value, is sent unchanged, and values are only converted
                        ' to the declared SqlDbType when the command runs.
                        cmdData.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftOpenDate)
                        cmdData.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftCloseDate)
                        cmdData.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftClosed)
                        cmdData.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftComputerName)
                        cmdData.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftNote)
                        cmdData.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftExported)
                        cmdData.ExecuteNonQuery()
                    End Using
                    ' The key query must follow the INSERT on this same connection; on a new
                    ' connection @@Identity would not see this insert's identity value.
                    Using cmdData As New SqlCommand("SELECT @@Identity", Connection)
                        cmdData.CommandTimeout = 60
                        ' The raw scalar from @@Identity, normally a Decimal, is stored in the row
                        ' without conversion, so any change of type is left to the row's indexer.
                        ' If no identity was generated, DBNull is stored.
                        drRow(FieldNamefldSalesShiftID) = cmdData.ExecuteScalar
                    End Using

                    Connection.Close()
                End Using

            Catch exp As System.Threading.ThreadAbortException
                objPerformance.Exception(exp)
                Throw
            Catch exp As Exception
                objPerformance.Exception(exp)
                Throw New ApplicationException("clsDbSalesShift.InsertAutoKeys: Error inserting record to table ""SalesShift"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a clsDrSalesShift row together with the ID already held in that row. The row object
    ''' is only read, never changed, and each of its columns, including fldSalesShiftID, must hold a
    ''' value the matching SqlDbType accepts.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrSalesShift)
        Using objPerformance As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [SalesShift] ([fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported]) VALUES (@fldSalesShiftID, @fldSalesShiftOpenDate, @fldSalesShiftCloseDate, @fldSalesShiftClosed, @fldSalesShiftComputerName, @fldSalesShiftNote, @fldSalesShiftExported)"

                Using Connection As New SqlConnection(g_strConnectionString)
                    Connection.Open()

                    Using cmdData As New SqlCommand(strSql, Connection)
                        cmdData.CommandTimeout = 60
                        ' The ID comes from the row itself, so the caller must fill
                        ' fldSalesShiftID before calling. A key that already exists causes a
                        ' server error, which is wrapped below.
                        cmdData.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                        cmdData.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftOpenDate)
                        cmdData.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftCloseDate)
                        cmdData.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftClosed)
                        cmdData.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftComputerName)
                        cmdData.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftNote)
                        cmdData.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftExported)
                        cmdData.ExecuteNonQuery()
                    End Using

                    Connection.Close()
                End Using

            Catch exp As System.Threading.ThreadAbortException
                objPerformance.Exception(exp)
                Throw
            Catch exp As Exception
                objPerformance.Exception(exp)
                Throw New ApplicationException("clsDbSalesShift.Insert: Error inserting record to table ""SalesShift"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal dtfldSalesShiftOpenDate As Date, ByVal dtfldSalesShiftCloseDate As Date, ByVal blnfldSalesShiftClosed As Boolean, ByVal strfldSalesShiftComputerName As String, ByVal strfldSalesShiftNote As String, ByVal blnfldSalesShiftExported As Nullable(Of Boolean)) As Long
        Using objPerformance As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [SalesShift] ([fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported]) VALUES (@fldSalesShiftOpenDate, @fldSalesShiftCloseDate, @fldSalesShiftClosed, @fldSalesShiftComputerName, @fldSalesShiftNote, @fldSalesShiftExported)"

                Dim lngID As Long

                ' The command is disposed at End Using, but the caller's connection stays open and
                ' is not touched after the method returns.
                Using cmdData As New SqlCommand(strSql, scConnection)
                    cmdData.CommandTimeout = 60
                    cmdData.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = dtfldSalesShiftOpenDate
                    cmdData.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = dtfldSalesShiftCloseDate
                    cmdData.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = blnfldSalesShiftClosed
                    cmdData.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = strfldSalesShiftComputerName
                    ' As in the other argument overloads, only a note of Nothing becomes NULL, and
                    ' an Exported value without a value becomes NULL as well.
                    If strfldSalesShiftNote Is Nothing Then
                        cmdData.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdData.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = strfldSalesShiftNote
                    End If
                    If Not blnfldSalesShiftExported.HasValue Then
                        cmdData.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdData.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = blnfldSalesShiftExported
                    End If
                    cmdData.ExecuteNonQuery()
                End Using
                ' The key is read on the caller's connection, so it belongs to this session's last
                ' identity insert. A statement run on that connection between the two commands
                ' would change the result.
                Using cmdData As New SqlCommand("SELECT @@Identity", scConnection)
                    cmdData.CommandTimeout = 60
                    lngID = CLng(cmdData.ExecuteScalar)
                End Using

                ' The Decimal from @@Identity has already been turned into a Long by CLng above,
                ' and a missing identity has already thrown there.
                Return lngID

            Catch exp As System.Threading.ThreadAbortException
                objPerformance.Exception(exp)
                Throw
            Catch exp As Exception
                objPerformance.Exception(exp)
                Throw New ApplicationException("clsDbSalesShift.Insert: Error inserting record to table ""SalesShift"": " & exp.Message, exp)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Inserts with a caller-supplied ID on a connection the caller has opened, and returns
    ''' nothing. The connection stays open afterwards for the caller's further use.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldSalesShiftID As Long, ByVal dtfldSalesShiftOpenDate As Date, ByVal dtfldSalesShiftCloseDate As Date, ByVal blnfldSalesShiftClosed As Boolean, ByVal strfldSalesShiftComputerName As String, ByVal strfldSalesShiftNote As String, ByVal blnfldSalesShiftExported As Nullable(Of Boolean))
        Using objPerformance As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [SalesShift] ([fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported]) VALUES (@fldSalesShiftID, @fldSalesShiftOpenDate, @fldSalesShiftCloseDate, @fldSalesShiftClosed, @fldSalesShiftComputerName, @fldSalesShiftNote, @fldSalesShiftExported)"

                ' No Connection.Close follows, unlike the overloads that open their own
                ' connection, because the caller keeps ownership of scConnection.
                Using cmdData As New SqlCommand(strSql, scConnection)
                    cmdData.CommandTimeout = 60
                    cmdData.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    cmdData.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = dtfldSalesShiftOpenDate
                    cmdData.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = dtfldSalesShiftCloseDate
                    cmdData.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = blnfldSalesShiftClosed
                    cmdData.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = strfldSalesShiftComputerName
                    If strfldSalesShiftNote Is Nothing Then
                        cmdData.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdData.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = strfldSalesShiftNote
                    End If
                    If Not blnfldSalesShiftExported.HasValue Then
                        cmdData.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdData.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = blnfldSalesShiftExported
                    End If
                    cmdData.ExecuteNonQuery()
                End Using

            Catch exp As System.Threading.ThreadAbortException
                objPerformance.Exception(exp)
                Throw
            Catch exp As Exception
                objPerformance.Exception(exp)
                Throw New ApplicationException("clsDbSalesShift.Insert: Error inserting record to table ""SalesShift"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based insert with a generated key on the caller's open connection. The new key is
    ''' written back into drRow, and the connection is left open.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSalesShift)
        Using objPerformance As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [SalesShift] ([fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported]) VALUES (@fldSalesShiftOpenDate, @fldSalesShiftCloseDate, @fldSalesShiftClosed, @fldSalesShiftComputerName, @fldSalesShiftNote, @fldSalesShiftExported)"

                Using cmdData As New SqlCommand(strSql, scConnection)
                    cmdData.CommandTimeout = 60
                    ' Row values go to the parameters unconverted, so DBNull.Value in a row column
                    ' becomes NULL in the table without a separate check.
                    cmdData.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftOpenDate)
                    cmdData.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftCloseDate)
                    cmdData.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftClosed)
                    cmdData.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftComputerName)
                    cmdData.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftNote)
                    cmdData.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftExported)
                    cmdData.ExecuteNonQuery()
                End Using
                Using cmdData As New SqlCommand("SELECT @@Identity", scConnection)
                    cmdData.CommandTimeout = 60
                    ' Stores the ExecuteScalar result, normally a Decimal identity, directly in
                    ' the row's ID field. If no identity value exists in this session, the field
                    ' receives DBNull.
                    drRow(FieldNamefldSalesShiftID) = cmdData.ExecuteScalar
                End Using

            Catch exp As System.Threading.ThreadAbortException
                objPerformance.Exception(exp)
                Throw
            Catch exp As Exception
                objPerformance.Exception(exp)
                Throw New ApplicationException("clsDbSalesShift.InsertAutoKeys: Error inserting record to table ""SalesShift"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based insert that sends the row's own ID on the caller's open connection. The row is
    ''' only read, nothing is returned, and the connection stays open.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSalesShift)
        Using objPerformance As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [SalesShift] ([fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported]) VALUES (@fldSalesShiftID, @fldSalesShiftOpenDate, @fldSalesShiftCloseDate, @fldSalesShiftClosed, @fldSalesShiftComputerName, @fldSalesShiftNote, @fldSalesShiftExported)"

                Using cmdData As New SqlCommand(strSql, scConnection)
                    cmdData.CommandTimeout = 60
                    ' fldSalesShiftID must already be set in the row. Whatever the indexer
                    ' returns, DBNull included, is sent as the key, and the server decides whether
                    ' it is accepted.
                    cmdData.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                    cmdData.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftOpenDate)
                    cmdData.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftCloseDate)
                    cmdData.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftClosed)
                    cmdData.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftComputerName)
                    cmdData.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftNote)
                    cmdData.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftExported)
                    ' A failure here, such as a duplicate key, leaves the caller's connection
                    ' open. The error reaches the caller as an ApplicationException with the
                    ' SqlException as its inner exception.
                    cmdData.ExecuteNonQuery()
                End Using

            Catch exp As System.Threading.ThreadAbortException
                objPerformance.Exception(exp)
                Throw
            Catch exp As Exception
                objPerformance.Exception(exp)
                Throw New ApplicationException("clsDbSalesShift.Insert: Error inserting record to table ""SalesShift"": " & exp.Message, exp)
            End Try
        End Using
    End Sub


#Region "Structures"

#End Region
End Class
