' Adds rows to the SQL Server Operator table with one parameterized INSERT that names all eleven
' columns, and keeps a column-name and SqlDbType constant for each of those columns. The Insert
' overloads take one typed argument per column and turn Nothing strings and empty nullable values
' into DBNull.Value. The InsertManualKeys overloads instead read each value out of a clsDrOperator
' by its column-name constant and pass it on unchanged. Each kind comes in three forms: one opens
' its own connection from g_strConnectionString, one runs on a connection the caller supplies, and
' one also enlists in a caller's SqlTransaction. Every method logs failures through a TraceObject
' and rethrows a ThreadAbortException unchanged, but wraps any other exception in an
' ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperator

#Region "Table Schema (Operator)"
    'Constant names and types associated with the table and its fields

    Public Const FieldNamefldOperatorCode As String = "fldOperatorCode"
    ''' <summary>
    ''' Each FieldName constant is also the key the InsertManualKeys methods use to read a value
    ''' from a clsDrOperator, so renaming a column means changing both the constant and the column
    ''' list in every INSERT text. The FieldType constants are not read by the insert code, which
    ''' repeats the SqlDbType in each Parameters.Add call, so changing one here does not change what
    ''' is bound.
    ''' </summary>
    Public Const FieldTypefldOperatorCode As SqlDbType = SqlDbType.SmallInt

    ''' <summary>
    ''' Unlike the other string columns, the typed Insert overloads bind the name without a
    ''' Nothing-to-DBNull check, so whatever string reference the caller passes is used as the
    ''' parameter value.
    ''' </summary>
    Public Const FieldNamefldOperatorName As String = "fldOperatorName"
    Public Const FieldTypefldOperatorName As SqlDbType = SqlDbType.VarChar

    ''' <summary>
    ''' The password is bound as given, as VarChar text; the typed overloads store NULL only when
    ''' the argument is Nothing, and an empty string is stored as an empty string.
    ''' </summary>
    Public Const FieldNamefldOperatorPassword As String = "fldOperatorPassword"
    Public Const FieldTypefldOperatorPassword As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldOperatorMaster As String = "fldOperatorMaster"
    ''' <summary>
    ''' Master and Active are Bit columns fed from non-nullable Booleans in the typed overloads, so
    ''' those overloads always supply True (1) or False (0) and can never write NULL to them.
    ''' </summary>
    Public Const FieldTypefldOperatorMaster As SqlDbType = SqlDbType.Bit

    Public Const FieldNamefldOperatorActive As String = "fldOperatorActive"
    Public Const FieldTypefldOperatorActive As SqlDbType = SqlDbType.Bit

    ''' <summary>
    ''' The domain user, grader code and domain identifier are optional VarChar columns; the typed
    ''' overloads write NULL for a Nothing argument and store any other string, including "", as is.
    ''' </summary>
    Public Const FieldNamefldOperatorDomainUser As String = "fldOperatorDomainUser"
    Public Const FieldTypefldOperatorDomainUser As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldOperatorMSAGraderCode As String = "fldOperatorMSAGraderCode"
    Public Const FieldTypefldOperatorMSAGraderCode As SqlDbType = SqlDbType.VarChar

    Public Const FieldNamefldOperatorDomainIdentifier As String = "fldOperatorDomainIdentifier"
    Public Const FieldTypefldOperatorDomainIdentifier As SqlDbType = SqlDbType.VarChar

    ''' <summary>
    ''' The typed overloads take this as Integer?, so a caller can leave the timeout unset: Nothing
    ''' is written as NULL, while 0 is a real value and is stored as 0.
    ''' </summary>
    Public Const FieldNamefldOperatorTimeoutMinutes As String = "fldOperatorTimeoutMinutes"
    Public Const FieldTypefldOperatorTimeoutMinutes As SqlDbType = SqlDbType.Int

    ''' <summary>
    ''' Bound from a Guid? in the typed overloads, where an unset value becomes NULL; the column is
    ''' a UniqueIdentifier, not an integer code.
    ''' </summary>
    Public Const FieldNameOperatorPreviledge As String = "OperatorPreviledge"
    Public Const FieldTypeOperatorPreviledge As SqlDbType = SqlDbType.UniqueIdentifier

    ''' <summary>
    ''' Barcode follows the same rule as the other optional strings: NULL for Nothing, otherwise the
    ''' text as given.
    ''' </summary>
    Public Const FieldNameOperatorBarcode As String = "OperatorBarcode"
    Public Const FieldTypeOperatorBarcode As SqlDbType = SqlDbType.VarChar
#End Region

#Region "Insert Commands"

    ''' <summary>
    ''' Inserts a record into the Operator table.
    ''' </summary>
    ''' <remarks>Uses global connection string, new connection is created.</remarks>
    Friend Shared Sub Insert( _
        ByVal shtfldOperatorCode As Short, _
        ByVal strfldOperatorName As String, _
        ByVal strfldOperatorPassword As String, _
        ByVal blnfldOperatorMaster As Boolean, _
        ByVal blnfldOperatorActive As Boolean, _
        ByVal strfldOperatorDomainUser As String, _
        ByVal strfldOperatorMSAGraderCode As String, _
        ByVal strfldOperatorDomainIdentifier As String, _
        ByVal intfldOperatorTimeoutMinutes As Integer?, _
        ByVal guidOperatorPreviledge As Guid?, _
        ByVal strOperatorBarcode As String)

        ' The TraceObject wraps the whole body, so it is disposed after a normal return and also
        ' after either catch block rethrows. Each exception is passed to it before that rethrow.
        Using trace As New TraceObject()
            Try
                'Sql command
                Dim strSqlCommand As String = _
                    "INSERT INTO [Operator] ([fldOperatorCode], [fldOperatorName], " & _
                    "[fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], " & _
                    "[fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                    "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode]) " & _
                    "VALUES (@fldOperatorCode, @fldOperatorName, " & _
                    "@fldOperatorPassword, @fldOperatorMaster, @fldOperatorActive, " & _
                    "@fldOperatorDomainUser, @fldOperatorMSAGraderCode, @fldOperatorDomainIdentifier, " & _
                    "@fldOperatorTimeoutMinutes, @OperatorPreviledge, @OperatorBarcode)"

                ' A fresh connection is made from the global g_strConnectionString for each call.
                ' The insert therefore runs as its own autocommitted statement and takes no part
                ' in any transaction the caller may hold on another connection.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSqlCommand, scConnection)
                        ' The command may run for up to 60 seconds, instead of SqlCommand's
                        ' default of 30, before it times out and fails into the catch below.
                        scCommand.CommandTimeout = 60
                        ' The operator code is always supplied by the caller and is not generated
                        ' by this statement. Any rejection of the value by the database, such as a
                        ' key conflict, comes back as an exception and is wrapped below.
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        scCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = strfldOperatorName
                        ' Nothing must be turned into DBNull.Value because SqlClient treats a
                        ' parameter whose Value is Nothing as not supplied, and the INSERT would
                        ' then fail. For example, a password of Nothing stores NULL, while ""
                        ' stores an empty string.
                        If strfldOperatorPassword Is Nothing Then
                            scCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = strfldOperatorPassword
                        End If
                        ' Booleans bind directly to Bit parameters: True is sent as 1 and False as
                        ' 0.
                        scCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = blnfldOperatorMaster
                        scCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = blnfldOperatorActive
                        If strfldOperatorDomainUser Is Nothing Then
                            scCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = strfldOperatorDomainUser
                        End If
                        If strfldOperatorMSAGraderCode Is Nothing Then
                            scCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = strfldOperatorMSAGraderCode
                        End If
                        If strfldOperatorDomainIdentifier Is Nothing Then
                            scCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = strfldOperatorDomainIdentifier
                        End If
                        ' HasValue separates an unset timeout from a real number. For example,
                        ' Nothing writes NULL and 15 writes 15.
                        If Not intfldOperatorTimeoutMinutes.HasValue Then
                            scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = DBNull.Value
                        Else
                            ' Assigning the Integer? to the Object-typed Value boxes it as a plain
                            ' Integer, because it is known here to have a value.
                            scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = intfldOperatorTimeoutMinutes
                        End If
                        ' The Guid? is handled like the timeout: an unset value becomes NULL, and
                        ' a set one is boxed as a Guid for the UniqueIdentifier parameter.
                        If Not guidOperatorPreviledge.HasValue Then
                            scCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = guidOperatorPreviledge
                        End If
                        If strOperatorBarcode Is Nothing Then
                            scCommand.Parameters.Add("@OperatorBarcode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@OperatorBarcode", SqlDbType.VarChar).Value = strOperatorBarcode
                        End If
                        ' The row count that ExecuteNonQuery returns is not read. Success is
                        ' signalled only by the absence of an exception.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Close is called on the success path only; if anything throws, the enclosing
                    ' Using still disposes the connection.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' This catch must come before the general one so that a thread abort is logged but
                ' not wrapped. The bare Throw rethrows the same exception object, so the runtime
                ' sees the abort itself.
                trace.Exception(ex) 'not an exception
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Other failures are wrapped with the method and table name in the message. The
                ' original exception is kept as InnerException, so a caller can still inspect the
                ' underlying SqlException.
                Throw New ApplicationException("clsDbOperator.Insert: Error inserting record to table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Builds the same eleven parameters from a clsDrOperator, reading each value by its FieldName
    ''' constant. Unlike Insert, it does no Nothing-to-DBNull conversion, so the value returned for
    ''' each column is sent exactly as it comes back from drRow.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrOperator)
        Using trace As New TraceObject()
            Try
                'Sql command
                Dim strSqlCommand As String = _
                    "INSERT INTO [Operator] ([fldOperatorCode], [fldOperatorName], " & _
                    "[fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], " & _
                    "[fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                    "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode]) " & _
                    "VALUES (@fldOperatorCode, @fldOperatorName, " & _
                    "@fldOperatorPassword, @fldOperatorMaster, @fldOperatorActive, " & _
                    "@fldOperatorDomainUser, @fldOperatorMSAGraderCode, @fldOperatorDomainIdentifier, " & _
                    "@fldOperatorTimeoutMinutes, @OperatorPreviledge, @OperatorBarcode)"

                ' Like the typed overload above, this opens its own connection from
                ' g_strConnectionString and commits on its own, outside any caller transaction.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSqlCommand, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Each lookup uses the schema constants above, so the keys the row
                        ' understands must match those names. The value is handed to the SqlDbType
                        ' of that parameter, which SqlClient must be able to convert when the
                        ' command runs.
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        scCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorName)
                        scCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorPassword)
                        scCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorMaster)
                        scCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorActive)
                        scCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainUser)
                        scCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorMSAGraderCode)
                        scCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainIdentifier)
                        scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = drRow(FieldNamefldOperatorTimeoutMinutes)
                        scCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameOperatorPreviledge)
                        scCommand.Parameters.Add("@OperatorBarcode", SqlDbType.VarChar).Value = drRow(FieldNameOperatorBarcode)
                        ' If drRow holds a value that cannot be converted to the parameter's type,
                        ' the error surfaces here or while the parameters are being prepared, and
                        ' is then wrapped by the catch below.
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex) 'not an exception
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The message text is the same as in the Insert overloads, so every insert method
                ' in this file reports failures as clsDbOperator.Insert. Only the InnerException
                ' and the trace tell the overloads apart.
                Throw New ApplicationException("clsDbOperator.Insert: Error inserting record to table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a record into the Operator table.
    ''' </summary>
    Friend Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal shtfldOperatorCode As Short, _
        ByVal strfldOperatorName As String, _
        ByVal strfldOperatorPassword As String, _
        ByVal blnfldOperatorMaster As Boolean, _
        ByVal blnfldOperatorActive As Boolean, _
        ByVal strfldOperatorDomainUser As String, _
        ByVal strfldOperatorMSAGraderCode As String, _
        ByVal strfldOperatorDomainIdentifier As String, _
        ByVal intfldOperatorTimeoutMinutes As Integer?, _
        ByVal guidOperatorPreviledge As Guid?, _
        ByVal strOperatorBarcode As String)

        ' This overload runs on a connection the caller owns: it neither opens nor closes it. The
        ' connection must already be open, otherwise ExecuteNonQuery throws and that error is
        ' wrapped below. The connection stays open afterwards for the caller's next call.
        Using trace As New TraceObject()
            Try
                'Sql command
                Dim strSqlCommand As String = _
                    "INSERT INTO [Operator] ([fldOperatorCode], [fldOperatorName], " & _
                    "[fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], " & _
                    "[fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                    "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode]) " & _
                    "VALUES (@fldOperatorCode, @fldOperatorName, " & _
                    "@fldOperatorPassword, @fldOperatorMaster, @fldOperatorActive, " & _
                    "@fldOperatorDomainUser, @fldOperatorMSAGraderCode, @fldOperatorDomainIdentifier, " & _
                    "@fldOperatorTimeoutMinutes, @OperatorPreviledge, @OperatorBarcode)"

                ' No transaction is attached to this command. If the caller's connection has a
                ' pending local transaction, SqlClient refuses to run a command without it, so in
                ' that case the overload that takes stTransaction is needed.
                Using scCommand As New SqlCommand(strSqlCommand, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = strfldOperatorName
                    ' The null handling is the same as in the self-connecting Insert: Nothing
                    ' strings and unset Integer? or Guid? values become DBNull.Value, and
                    ' everything else is bound as given.
                    If strfldOperatorPassword Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = strfldOperatorPassword
                    End If
                    scCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = blnfldOperatorMaster
                    scCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = blnfldOperatorActive
                    If strfldOperatorDomainUser Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = strfldOperatorDomainUser
                    End If
                    If strfldOperatorMSAGraderCode Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = strfldOperatorMSAGraderCode
                    End If
                    If strfldOperatorDomainIdentifier Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = strfldOperatorDomainIdentifier
                    End If
                    If Not intfldOperatorTimeoutMinutes.HasValue Then
                        scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = intfldOperatorTimeoutMinutes
                    End If
                    If Not guidOperatorPreviledge.HasValue Then
                        scCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = guidOperatorPreviledge
                    End If
                    If strOperatorBarcode Is Nothing Then
                        scCommand.Parameters.Add("@OperatorBarcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@OperatorBarcode", SqlDbType.VarChar).Value = strOperatorBarcode
                    End If
                    ' Only the command is disposed here; the caller's connection is left open.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex) 'not an exception
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Insert: Error inserting record to table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This is the row-based insert on a connection the caller supplies. The same ownership rules
    ''' apply as for the connection overload of Insert: the connection must be open, it is not
    ''' closed here, and no transaction is attached.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrOperator)
        Using trace As New TraceObject()
            Try
                'Sql command
                Dim strSqlCommand As String = _
                    "INSERT INTO [Operator] ([fldOperatorCode], [fldOperatorName], " & _
                    "[fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], " & _
                    "[fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                    "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode]) " & _
                    "VALUES (@fldOperatorCode, @fldOperatorName, " & _
                    "@fldOperatorPassword, @fldOperatorMaster, @fldOperatorActive, " & _
                    "@fldOperatorDomainUser, @fldOperatorMSAGraderCode, @fldOperatorDomainIdentifier, " & _
                    "@fldOperatorTimeoutMinutes, @OperatorPreviledge, @OperatorBarcode)"

                ' Without a transaction argument, this fails in the same way as the typed overload
                ' if the connection already has an open local transaction.
                Using scCommand As New SqlCommand(strSqlCommand, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorName)
                    scCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorPassword)
                    scCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorMaster)
                    scCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorActive)
                    scCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainUser)
                    scCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorMSAGraderCode)
                    scCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainIdentifier)
                    scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = drRow(FieldNamefldOperatorTimeoutMinutes)
                    scCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameOperatorPreviledge)
                    scCommand.Parameters.Add("@OperatorBarcode", SqlDbType.VarChar).Value = drRow(FieldNameOperatorBarcode)
                    ' As in every method here, the affected-row count is discarded.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex) 'not an exception
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Insert: Error inserting record to table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Inserts a record into the Operator table.
    ''' </summary>
    Friend Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal shtfldOperatorCode As Short, _
        ByVal strfldOperatorName As String, _
        ByVal strfldOperatorPassword As String, _
        ByVal blnfldOperatorMaster As Boolean, _
        ByVal blnfldOperatorActive As Boolean, _
        ByVal strfldOperatorDomainUser As String, _
        ByVal strfldOperatorMSAGraderCode As String, _
        ByVal strfldOperatorDomainIdentifier As String, _
        ByVal intfldOperatorTimeoutMinutes As Integer?, _
        ByVal guidOperatorPreviledge As Guid?, _
        ByVal strOperatorBarcode As String)

        Using trace As New TraceObject()
            Try
                'Sql command
                Dim strSqlCommand As String = _
                    "INSERT INTO [Operator] ([fldOperatorCode], [fldOperatorName], " & _
                    "[fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], " & _
                    "[fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                    "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode]) " & _
                    "VALUES (@fldOperatorCode, @fldOperatorName, " & _
                    "@fldOperatorPassword, @fldOperatorMaster, @fldOperatorActive, " & _
                    "@fldOperatorDomainUser, @fldOperatorMSAGraderCode, @fldOperatorDomainIdentifier, " & _
                    "@fldOperatorTimeoutMinutes, @OperatorPreviledge, @OperatorBarcode)"

                ' The command is enlisted in stTransaction, which must belong to scConnection.
                ' Committing or rolling back is left entirely to the caller; a failure here only
                ' logs and rethrows, and leaves the transaction as it is.
                Using scCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = strfldOperatorName
                    ' These null conversions match the other two typed overloads, so a given set
                    ' of arguments writes the same row whichever connection form is used.
                    If strfldOperatorPassword Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = strfldOperatorPassword
                    End If
                    scCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = blnfldOperatorMaster
                    scCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = blnfldOperatorActive
                    If strfldOperatorDomainUser Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = strfldOperatorDomainUser
                    End If
                    If strfldOperatorMSAGraderCode Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = strfldOperatorMSAGraderCode
                    End If
                    If strfldOperatorDomainIdentifier Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = strfldOperatorDomainIdentifier
                    End If
                    If Not intfldOperatorTimeoutMinutes.HasValue Then
                        scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = intfldOperatorTimeoutMinutes
                    End If
                    If Not guidOperatorPreviledge.HasValue Then
                        scCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = guidOperatorPreviledge
                    End If
                    If strOperatorBarcode Is Nothing Then
                        scCommand.Parameters.Add("@OperatorBarcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@OperatorBarcode", SqlDbType.VarChar).Value = strOperatorBarcode
                    End If
                    ' Until the caller commits stTransaction, the new row is visible only through
                    ' that transaction, and it is discarded if the caller rolls back.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex) 'not an exception
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Insert: Error inserting record to table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This is the row-based insert enlisted in a caller's transaction, the counterpart of the
    ''' transactional Insert. Values from drRow are sent without any null conversion.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrOperator)
        Using trace As New TraceObject()
            Try
                'Sql command
                Dim strSqlCommand As String = _
                    "INSERT INTO [Operator] ([fldOperatorCode], [fldOperatorName], " & _
                    "[fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], " & _
                    "[fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                    "[fldOperatorTimeoutMinutes], [OperatorPreviledge], [OperatorBarcode]) " & _
                    "VALUES (@fldOperatorCode, @fldOperatorName, " & _
                    "@fldOperatorPassword, @fldOperatorMaster, @fldOperatorActive, " & _
                    "@fldOperatorDomainUser, @fldOperatorMSAGraderCode, @fldOperatorDomainIdentifier, " & _
                    "@fldOperatorTimeoutMinutes, @OperatorPreviledge, @OperatorBarcode)"

                ' As in the transactional Insert, scConnection and stTransaction must match, and
                ' this method commits nothing itself.
                Using scCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorName)
                    scCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorPassword)
                    scCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorMaster)
                    scCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorActive)
                    scCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainUser)
                    scCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorMSAGraderCode)
                    scCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainIdentifier)
                    scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = drRow(FieldNamefldOperatorTimeoutMinutes)
                    scCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameOperatorPreviledge)
                    scCommand.Parameters.Add("@OperatorBarcode", SqlDbType.VarChar).Value = drRow(FieldNameOperatorBarcode)
                    ' After a failure, the wrapped exception reaches the caller, which decides
                    ' whether to roll back stTransaction or carry on with it.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex) 'not an exception
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The same wrapping as in the other methods: a thread abort was already rethrown
                ' unchanged above, and any other error is wrapped in an ApplicationException that
                ' keeps the original as InnerException.
                Throw New ApplicationException("clsDbOperator.Insert: Error inserting record to table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

End Class
