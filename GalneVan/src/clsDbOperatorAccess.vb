' Writes rows of the OperatorAccess table through SqlClient with a set of shared Insert,
' InsertManualKeys and Update overloads, each of which builds one parameterized statement and runs
' it once with ExecuteNonQuery. Each operation has up to three connection variants: one opens and
' closes its own connection from g_strConnectionString, one runs on a caller-supplied connection,
' and one also enlists the command in a caller-supplied transaction. Values arrive as typed
' arguments, as a row read through the field-name constants, or, for Update, as caller-built
' SqlParameter objects that define the SET list. Every method runs inside a
' modPerformance.TraceObject, reports failures to it, and rethrows them wrapped in an
' ApplicationException, except ThreadAbortException, which passes through with its own type.
Imports System.Data.SqlClient
Imports Valtatia.Logging


Partial Public NotInheritable Class clsDbOperatorAccess
#Region " Field Name Constants "
    ''' <summary>
    ''' Column names of OperatorAccess, kept as constants so the row-based overloads index the row
    ''' with the same spelling the SQL text uses; renaming a column means changing both the constant
    ''' and the literal SQL strings below.
    ''' </summary>
    Public Const FieldNamefldOperatorCode As String = "fldOperatorCode"
    ''' <summary>
    ''' The SqlDbType constants match the types given to each parameter in this file: SmallInt for
    ''' the Int16 operator code, BigInt for the Int64 access ID, Bit for the Boolean flag.
    ''' </summary>
    Public Const FieldTypefldOperatorCode As SqlDbType = SqlDbType.SmallInt
    Public Const FieldNamefldAccessID As String = "fldAccessID"
    Public Const FieldTypefldAccessID As SqlDbType = SqlDbType.BigInt
    Public Const FieldNamefldOperatorAccessGranted As String = "fldOperatorAccessGranted"
    Public Const FieldTypefldOperatorAccessGranted As SqlDbType = SqlDbType.Bit
#End Region

#Region " Methods "

#Region " Insert "

    ''' <summary>
    ''' Insert a record to the table "OperatorAccess".
    ''' Using a new SQL connection and a parameterized query.
    ''' Accepts parameters for each field as arguments.
    ''' </summary>
    Friend Shared Sub Insert(ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64, ByVal blnfldOperatorAccessGranted As Boolean)
        ' The Using block disposes the trace object on every exit path, including the rethrows in
        ' the Catch blocks, so the trace is closed whether the insert succeeds or fails.
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try

                ' The statement lists all three columns explicitly, so the insert does not depend
                ' on the table's column order; values reach the server only as parameters, never
                ' as text in the statement.
                Dim strSQL As String = "INSERT INTO [OperatorAccess] " & _
                                        "([fldOperatorCode], " & _
                                        "[fldAccessID], " & _
                                        "[fldOperatorAccessGranted]) " & _
                                        "VALUES " & _
                                        "(@fldOperatorCode, " & _
                                        "@fldAccessID, " & _
                                        "@fldOperatorAccessGranted)"

                ' This overload owns its connection: it is created and opened here and disposed by
                ' the Using block, so the caller needs no open connection and cannot share a
                ' transaction with this insert.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        ' The timeout is in seconds; a statement still running after 60 seconds
                        ' raises a SqlException, which the general Catch below wraps.
                        scCommand.CommandTimeout = 60
                        ' Declaring each parameter's SqlDbType explicitly keeps SqlClient from
                        ' inferring the type from the .NET value; the Int16, Int64 and Boolean
                        ' arguments map directly onto SmallInt, BigInt and Bit.
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                        scCommand.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = blnfldOperatorAccessGranted
                        ' The affected-row count is not read; any server-side failure, such as a
                        ' constraint violation, surfaces here as an exception and goes to the
                        ' Catch blocks.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Close runs only on the success path; when an exception is thrown, the Using
                    ' block's Dispose still closes the connection.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' ThreadAbortException gets its own Catch so it is logged but rethrown unwrapped;
                ' the runtime re-raises it at the end of any Catch block anyway, and wrapping it
                ' would hide its type from callers.
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                ' Every other failure is logged, then replaced by an ApplicationException whose
                ' message prefixes the method and table to the original message and keeps the
                ' original as InnerException, so callers see one exception type whatever the
                ' source.
                Throw New ApplicationException("clsDbOperatorAccess.Insert: Error inserting record to table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Insert a record to the table "OperatorAccess".
    ''' Using a new SQL connection and a parameterized query.
    ''' Accepts parameters for every field as properties of a "DataRow".
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrOperatorAccess)
        ' Same statement and connection handling as the argument-based Insert; only the source of
        ' the values differs, so both must be kept in step when the table changes.
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "INSERT INTO [OperatorAccess] " & _
                                        "([fldOperatorCode], " & _
                                        "[fldAccessID], " & _
                                        "[fldOperatorAccessGranted]) " & _
                                        "VALUES " & _
                                        "(@fldOperatorCode, " & _
                                        "@fldAccessID, " & _
                                        "@fldOperatorAccessGranted)"

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Each value is read from the row by its column-name constant and assigned
                        ' as Object, so conversion to SmallInt, BigInt or Bit happens when
                        ' SqlClient sends the command; a value that does not fit, for example an
                        ' operator code of 40000 for SmallInt, fails only at ExecuteNonQuery and
                        ' is wrapped below.
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                        ' A DBNull.Value read from the row is sent as SQL NULL, so whether a
                        ' missing flag is accepted depends on the table's own column definition.
                        scCommand.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorAccessGranted)
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                ' Row-based failures use the same message text as the argument-based Insert, so
                ' the log message alone does not tell the two overloads apart; the stack trace of
                ' the inner exception does.
                Throw New ApplicationException("clsDbOperatorAccess.Insert: Error inserting record to table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Insert a record to the table "OperatorAccess".
    ''' Using a provided SQL connection and a parameterized query.
    ''' Accepts parameters for each field as arguments.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64, ByVal blnfldOperatorAccessGranted As Boolean)
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "INSERT INTO [OperatorAccess] " & _
                                        "([fldOperatorCode], " & _
                                        "[fldAccessID], " & _
                                        "[fldOperatorAccessGranted]) " & _
                                        "VALUES " & _
                                        "(@fldOperatorCode, " & _
                                        "@fldAccessID, " & _
                                        "@fldOperatorAccessGranted)"

                ' This overload neither opens nor closes the connection, so the caller must pass
                ' one that is already open and keeps ownership of it afterwards;
                ' SqlCommand.ExecuteNonQuery throws InvalidOperationException on a closed
                ' connection, and that error is wrapped like any other.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCommand.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = blnfldOperatorAccessGranted
                    ' If the caller has a local transaction pending on this connection, SqlClient
                    ' rejects a command that is not enlisted in it; such callers must use the
                    ' overload that takes the SqlTransaction.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Insert: Error inserting record to table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Insert a record to the table "OperatorAccess".
    ''' Using a provided SQL connection and a parameterized query.
    ''' Accepts parameters for every field as properties of a "DataRow".
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrOperatorAccess)
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "INSERT INTO [OperatorAccess] " & _
                                        "([fldOperatorCode], " & _
                                        "[fldAccessID], " & _
                                        "[fldOperatorAccessGranted]) " & _
                                        "VALUES " & _
                                        "(@fldOperatorCode, " & _
                                        "@fldAccessID, " & _
                                        "@fldOperatorAccessGranted)"

                ' Same caller-owned connection rules as the argument-based overload above: open on
                ' entry, left open on exit, no transaction attached to the command.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCommand.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorAccessGranted)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Insert: Error inserting record to table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Insert a record to the table "OperatorAccess".
    ''' Using a provided SQL connection in a provided SQL Transaction,
    ''' and a parameterized query.
    ''' Accepts parameters for each field as arguments.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64, ByVal blnfldOperatorAccessGranted As Boolean)
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "INSERT INTO [OperatorAccess] " & _
                                        "([fldOperatorCode], " & _
                                        "[fldAccessID], " & _
                                        "[fldOperatorAccessGranted]) " & _
                                        "VALUES " & _
                                        "(@fldOperatorCode, " & _
                                        "@fldAccessID, " & _
                                        "@fldOperatorAccessGranted)"

                ' Passing the transaction to the command constructor enlists the insert in it; the
                ' transaction must belong to scConnection, and commit or rollback stays with the
                ' caller, so a later rollback removes this row.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCommand.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = blnfldOperatorAccessGranted
                    ' An exception here does not roll back the transaction; the caller decides
                    ' what to do with it after catching the wrapped ApplicationException.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Insert: Error inserting record to table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Insert a record to the table "OperatorAccess".
    ''' Using a provided SQL connection in a provided SQL Transaction,
    ''' and a parameterized query.
    ''' Accepts parameters for every field as properties of a "DataRow".
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrOperatorAccess)
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "INSERT INTO [OperatorAccess] " & _
                                        "([fldOperatorCode], " & _
                                        "[fldAccessID], " & _
                                        "[fldOperatorAccessGranted]) " & _
                                        "VALUES " & _
                                        "(@fldOperatorCode, " & _
                                        "@fldAccessID, " & _
                                        "@fldOperatorAccessGranted)"

                ' Transactional row-based variant: the caller supplies both the open connection
                ' and its transaction, and this method only adds the command to them.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Values come from the row exactly as in the other InsertManualKeys overloads,
                    ' so the same late type conversion and DBNull-to-NULL behaviour apply inside
                    ' the transaction.
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCommand.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorAccessGranted)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Insert: Error inserting record to table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region ' Insert Methods

#Region " Update "

    ''' <summary>
    ''' Update the record in the table "OperatorAccess".
    ''' Use the primary key for identifying record.
    ''' Using a new SQL connection and a parameterized query.
    ''' Accepts parameters for each field as arguments.
    ''' </summary>
    Friend Shared Sub Update(ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64, ByVal blnfldOperatorAccessGranted As Boolean)
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try

                ' Only the flag column is written; the operator code and access ID appear solely
                ' in the WHERE clause as the composite key, so this method cannot move a record to
                ' a different key.
                Dim strSQL As String = "UPDATE [OperatorAccess] SET " & _
                                        "[fldOperatorAccessGranted] = @fldOperatorAccessGranted " & _
                                        "WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                        scCommand.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = blnfldOperatorAccessGranted
                        ' The affected-row count is ignored, so an update whose key matches no
                        ' record completes without error and inserts nothing; callers that need a
                        ' row to exist must insert it themselves.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' As in Insert, Close here is reached only on success; disposal of the
                    ' connection covers the failure path.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Update: Error updating record in table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update the record in the table "OperatorAccess".
    ''' Use the primary key for identifying record.
    ''' Using a new SQL connection and a parameterized query.
    ''' Accepts parameters for each field as properties of a "DataRow".
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrOperatorAccess)
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "UPDATE [OperatorAccess] SET " & _
                                        "[fldOperatorAccessGranted] = @fldOperatorAccessGranted " & _
                                        "WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key values and the new flag are all read from the row; the row's key
                        ' columns must still hold the record's stored key, since the WHERE clause
                        ' matches on them.
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                        scCommand.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorAccessGranted)
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Update: Error updating record in table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update the record in the table "OperatorAccess".
    ''' Use the primary key for identifying record.
    ''' Using a new SQL connection and a parameterized query.
    ''' Accepts primary key fields as arguments,
    ''' and SQL statement parts as SQL Parameter objects
    ''' formulating the values to be set.
    ''' </summary>
    Friend Shared Sub Update(ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64, ByVal ParamArray aspParams As SqlParameter())
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Dim strSQL As String
            Dim lstUpdates As New List(Of String)
            Try

                ' Each caller-supplied parameter becomes one assignment in the SET list, so the
                ' parameter's name decides which column is written and its value decides what is
                ' written.
                For Each spParam As SqlParameter In aspParams

                    ' Only the '@' prefix is checked; the exception is raised inside the Try, so
                    ' it reaches the general Catch and is wrapped a second time under the Update
                    ' message.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trimming '@' turns the parameter name into the column name: a parameter
                    ' named "@fldOperatorAccessGranted" yields "[fldOperatorAccessGranted] =
                    ' @fldOperatorAccessGranted", and the value itself stays in the parameter.
                    lstUpdates.Add("[" & spParam.ParameterName.TrimStart("@") & "] = " & spParam.ParameterName)

                Next

                ' With one flag parameter the statement becomes "UPDATE [OperatorAccess] SET
                ' [fldOperatorAccessGranted] = @fldOperatorAccessGranted WHERE ..."; with no
                ' parameters the SET list is empty, the server rejects the statement, and the
                ' error arrives wrapped.
                strSQL = "UPDATE [OperatorAccess] SET " & _
                    String.Join(", ", lstUpdates.ToArray()) & " " & _
                    "WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key parameters are added with fixed types, while the SET parameters
                        ' keep whatever type and value the caller gave them.
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                        ' The caller's SqlParameter objects are added to this command's collection
                        ' directly; SqlClient allows a parameter to belong to only one collection
                        ' at a time, so callers should build new SqlParameter objects for each
                        ' call.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Update: Error updating record in table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update the record in the table "OperatorAccess".
    ''' Use the primary key for identifying record.
    ''' Using a provided SQL connection and a parameterized query.
    ''' Accepts parameters for each field as arguments.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64, ByVal blnfldOperatorAccessGranted As Boolean)
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "UPDATE [OperatorAccess] SET " & _
                                        "[fldOperatorAccessGranted] = @fldOperatorAccessGranted " & _
                                        "WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' Caller-owned connection variant of the fixed-column Update: the connection must
                ' already be open, stays open afterwards, and no transaction is attached to the
                ' command.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCommand.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = blnfldOperatorAccessGranted
                    ' As in the other updates, a key with no matching record leaves the table
                    ' unchanged and raises nothing.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Update: Error updating record in table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update the record in the table "OperatorAccess".
    ''' Use the primary key for identifying record.
    ''' Using a provided SQL connection and a parameterized query.
    ''' Accepts parameters for every field as properties of a "DataRow".
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrOperatorAccess)
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "UPDATE [OperatorAccess] SET " & _
                                        "[fldOperatorAccessGranted] = @fldOperatorAccessGranted " & _
                                        "WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' Row-based update on the caller's open connection; key and flag come from the row
                ' by the column-name constants, and the connection is left open for the caller.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCommand.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorAccessGranted)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Update: Error updating record in table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update the record in the table "OperatorAccess".
    ''' Use the primary key for identifying record.
    ''' Using a provided SQL connection and a parameterized query.
    ''' Accepts primary key fields as arguments,
    ''' and SQL statement parts as SQL Parameter objects
    ''' formulating the values to be set.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64, ByVal ParamArray aspParams As SqlParameter())
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Dim strSQL As String
            Dim lstUpdates As New List(Of String)

            Try

                ' The SET list is assembled exactly as in the self-connecting ParamArray overload;
                ' the same '@' check and the same one-parameter-one-column rule apply.
                For Each spParam As SqlParameter In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    lstUpdates.Add("[" & spParam.ParameterName.TrimStart("@") & "] = " & spParam.ParameterName)
                Next

                ' The WHERE clause always uses the two key parameters added below, so the
                ' caller-supplied parameters can only change columns, not which record is
                ' selected.
                strSQL = "UPDATE [OperatorAccess] SET " & _
                    String.Join(", ", lstUpdates.ToArray()) & " " & _
                    "WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    ' The caller's parameters join the two key parameters in one collection; the
                    ' SQL text above must reference exactly the names present here, or the server
                    ' reports an undeclared variable.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Update: Error updating record in table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update the record in the table "OperatorAccess".
    ''' Use the primary key for identifying record.
    ''' Using a provided SQL connection in a provided SQL Transaction,
    ''' and a parameterized query.
    ''' Accepts parameters for each field as arguments.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64, ByVal blnfldOperatorAccessGranted As Boolean)
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "UPDATE [OperatorAccess] SET " & _
                                        "[fldOperatorAccessGranted] = @fldOperatorAccessGranted " & _
                                        "WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' Fixed-column update enlisted in the caller's transaction; the transaction must
                ' belong to scConnection, and committing or rolling back the change remains the
                ' caller's job.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCommand.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = blnfldOperatorAccessGranted
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Update: Error updating record in table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update the record in the table "OperatorAccess".
    ''' Use the primary key for identifying record.
    ''' Using a provided SQL connection in a provided SQL Transaction,
    ''' and a parameterized query.
    ''' Accepts parameters for every field as properties of a "DataRow".
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrOperatorAccess)
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "UPDATE [OperatorAccess] SET " & _
                                        "[fldOperatorAccessGranted] = @fldOperatorAccessGranted " & _
                                        "WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' Transactional row-based update: both key columns and the flag are read from the
                ' row, and the statement runs inside the caller's transaction.
                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCommand.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorAccessGranted)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Update: Error updating record in table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update the record in the table "OperatorAccess".
    ''' Use the primary key for identifying record.
    ''' Using a provided SQL connection in a provided SQL Transaction,
    ''' and a parameterized query.
    ''' Accepts primary key fields as arguments,
    ''' and SQL statement parts as SQL Parameter objects
    ''' formulating the values to be set.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64, ByVal ParamArray aspParams As SqlParameter())
        Using _t As modPerformance.TraceObject = New modPerformance.TraceObject()
            Dim strSQL As String
            Dim lstUpdates As New List(Of String)

            Try
                ' Transactional form of the assembled update; a bad parameter name aborts before
                ' any command is created, so nothing is sent to the server and the transaction is
                ' left untouched by this call.
                For Each spParam As SqlParameter In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    lstUpdates.Add("[" & spParam.ParameterName.TrimStart("@") & "] = " & spParam.ParameterName)

                Next

                ' Same statement shape as the other ParamArray overloads, for example "SET
                ' [fldOperatorAccessGranted] = @fldOperatorAccessGranted" followed by the fixed
                ' composite-key WHERE clause.
                strSQL = "UPDATE [OperatorAccess] SET " & _
                    String.Join(", ", lstUpdates.ToArray()) & " " & _
                    "WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    ' Adding the caller's parameters after the key parameters lets the SET names
                    ' and the WHERE names coexist in one collection, provided no caller parameter
                    ' reuses a key parameter's name.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                _t.Exception(ex)
                Throw
            Catch ex As Exception
                _t.Exception(ex)
                ' Failures, including the wrapped '@' check, leave the caller's transaction open;
                ' the caller must decide whether to roll it back after catching this
                ' ApplicationException.
                Throw New ApplicationException("clsDbOperatorAccess.Update: Error updating record in table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region ' Update Methods

#End Region ' Methods

End Class
