' Writes one row of the SQL Server [Operator] table, found by its fldOperatorCode, through six
' Update overloads that differ in two ways. The first is where the values come from: separate
' typed arguments, a clsDrOperator row, or a caller-built list of SqlParameter objects naming only
' the columns to change. The second is who owns the connection: a new one opened from
' modGlobals.g_strConnectionString, an already open caller connection, or a caller connection plus
' a SqlTransaction. Every overload runs one parameterised UPDATE with a 60-second command timeout
' inside a modPerformance.TraceObject, and reports failures to that trace object before
' rethrowing. The count returned by ExecuteNonQuery is not read, so a code that matches no row
' changes nothing and raises no error.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperator

    ''' <summary>
    ''' Full-row update on a connection of its own: all ten SET columns are overwritten, so the
    ''' caller must pass current values even for fields it does not mean to change. Nothing strings
    ''' and empty nullables become SQL NULL, but strfldOperatorName is passed as given with no such
    ''' mapping.
    ''' </summary>
    Friend Shared Sub Update(shtfldOperatorCode As Short, strfldOperatorName As String, strfldOperatorPassword As String, blnfldOperatorMaster As Boolean, blnfldOperatorActive As Boolean, strfldOperatorDomainUser As String, strfldOperatorMSAGraderCode As String, strfldOperatorDomainIdentifier As String, intfldOperatorTimeoutMinutes As Integer?, guidOperatorPreviledge As Guid?, strOperatorBarcode As String)
        ' The trace object stays alive through the Catch blocks, so objTrace.Exception can record
        ' a failure before the exception leaves the method.
        Using objTrace As New modPerformance.TraceObject()
            Try
                ' The key appears only in the WHERE clause, so this statement never changes
                ' fldOperatorCode itself.
                Dim strSQL As String = "UPDATE [Operator] SET [fldOperatorName] = @fldOperatorName, [fldOperatorPassword] = @fldOperatorPassword, [fldOperatorMaster] = @fldOperatorMaster, [fldOperatorActive] = @fldOperatorActive, [fldOperatorDomainUser] = @fldOperatorDomainUser, [fldOperatorMSAGraderCode] = @fldOperatorMSAGraderCode, [fldOperatorDomainIdentifier] = @fldOperatorDomainIdentifier, [fldOperatorTimeoutMinutes] = @fldOperatorTimeoutMinutes, [OperatorPreviledge] = @OperatorPreviledge, [OperatorBarcode] = @OperatorBarcode WHERE [fldOperatorCode] = @fldOperatorCode"
                ' Disposal at End Using releases the connection even when an exception is thrown.
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Measured in seconds; a command that runs longer fails with a
                        ' SqlException, which the general Catch wraps like any other error.
                        scCommand.CommandTimeout = 60
                        ' SqlClient binds parameters by name, so adding the key first, although it
                        ' comes last in the SQL text, does not matter. A Short maps to SmallInt,
                        ' which limits codes to -32768 through 32767.
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        ' Unlike the other string arguments, the name gets no
                        ' Nothing-to-DBNull.Value mapping, so the caller must supply it.
                        scCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = strfldOperatorName
                        ' A Nothing string is stored as SQL NULL, while an empty string is written
                        ' as is. The domain user, grader code, domain identifier and barcode below
                        ' follow the same rule.
                        If strfldOperatorPassword Is Nothing Then
                            scCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = strfldOperatorPassword
                        End If
                        ' Booleans go out as Bit: True is stored as 1 and False as 0.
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
                        ' A nullable with no value becomes SQL NULL; otherwise its Integer is
                        ' sent, so 15 is written as 15. The Guid? below follows the same rule.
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
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Reached only on success; when an exception is thrown, the End Using disposal
                    ' closes the connection instead.
                    scConnection.Close()
                End Using
                Return
            Catch exAbort As Threading.ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                ' The trace records the original exception type and stack before it is replaced by
                ' the ApplicationException below.
                objTrace.Exception(ex)
                ' The original message is appended to a fixed prefix naming the method and table,
                ' and the exception itself is kept as InnerException.
                Throw New ApplicationException("clsDbOperator.Update: Error updating record in table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Copies all eleven values from the clsDrOperator row, key included, into a full-row update on
    ''' a connection of its own. Values are passed as the indexer returns them, so a DBNull field is
    ''' written as SQL NULL and no further mapping is done.
    ''' </summary>
    Friend Shared Sub Update(drRow As clsDrOperator)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "UPDATE [Operator] SET [fldOperatorName] = @fldOperatorName, [fldOperatorPassword] = @fldOperatorPassword, [fldOperatorMaster] = @fldOperatorMaster, [fldOperatorActive] = @fldOperatorActive, [fldOperatorDomainUser] = @fldOperatorDomainUser, [fldOperatorMSAGraderCode] = @fldOperatorMSAGraderCode, [fldOperatorDomainIdentifier] = @fldOperatorDomainIdentifier, [fldOperatorTimeoutMinutes] = @fldOperatorTimeoutMinutes, [OperatorPreviledge] = @OperatorPreviledge, [OperatorBarcode] = @OperatorBarcode WHERE [fldOperatorCode] = @fldOperatorCode"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key is read from the same row, so the row must carry the code of the
                        ' record it is meant to update.
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        scCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorName)
                        ' The value is assigned without checks; SqlClient converts it to the
                        ' declared SqlDbType only when the command runs, so a value of an
                        ' incompatible type fails there and is wrapped by the general Catch.
                        scCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorPassword)
                        scCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorMaster)
                        scCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorActive)
                        scCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainUser)
                        scCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorMSAGraderCode)
                        scCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainIdentifier)
                        scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = drRow(FieldNamefldOperatorTimeoutMinutes)
                        scCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameOperatorPreviledge)
                        scCommand.Parameters.Add("@OperatorBarcode", SqlDbType.VarChar).Value = drRow(FieldNameOperatorBarcode)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
                Return
            Catch exAbort As Threading.ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Update: Error updating record in table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(shtfldOperatorCode As Short, ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim lstSet As New List(Of String)()
            Try
                ' Builds one "[column] = @name" pair per parameter, in the order given. With an
                ' empty aspParams the SET clause comes out blank and the server rejects the
                ' statement, which surfaces as the wrapped ApplicationException.
                For Each spParam As SqlParameter In aspParams
                    ' The check throws inside the Try, so the general Catch rewraps it: the caller
                    ' sees the "clsDbOperator.Update" prefix followed by "Parameter name missing
                    ' leading '@'. Parameter: " and the name. At that point no connection has been
                    ' opened.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' TrimStart removes every leading "@", so "@fldOperatorName" becomes the pair
                    ' "[fldOperatorName] = @fldOperatorName".
                    lstSet.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With "@fldOperatorName" and "@fldOperatorActive" passed, this yields "UPDATE
                ' [Operator] SET [fldOperatorName] = @fldOperatorName, [fldOperatorActive] =
                ' @fldOperatorActive WHERE [fldOperatorCode] = @fldOperatorCode".
                strSQL = "UPDATE [Operator] SET " & String.Join(", ", lstSet.ToArray()) & " WHERE [fldOperatorCode] = @fldOperatorCode"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key parameter is added here, so aspParams must not also contain
                        ' "@fldOperatorCode"; that name would then be declared twice and the
                        ' statement would fail.
                        scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        ' The caller's SqlParameter objects are attached as they are, so their
                        ' SqlDbType, size and Value decide how each column is written. A
                        ' SqlParameter can belong to only one parameter collection at a time, so
                        ' these instances become tied to this command.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
                Return
            Catch exAbort As Threading.ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Update: Error updating record in table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same full-row update as the first overload, but on the caller's connection, which must
    ''' already be open because this method neither opens nor closes it. The command carries no
    ''' transaction, so SqlClient rejects it on a connection with a pending local SqlTransaction;
    ''' the overload taking stTransaction covers that case.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, shtfldOperatorCode As Short, strfldOperatorName As String, strfldOperatorPassword As String, blnfldOperatorMaster As Boolean, blnfldOperatorActive As Boolean, strfldOperatorDomainUser As String, strfldOperatorMSAGraderCode As String, strfldOperatorDomainIdentifier As String, intfldOperatorTimeoutMinutes As Integer?, guidOperatorPreviledge As Guid?, strOperatorBarcode As String)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "UPDATE [Operator] SET [fldOperatorName] = @fldOperatorName, [fldOperatorPassword] = @fldOperatorPassword, [fldOperatorMaster] = @fldOperatorMaster, [fldOperatorActive] = @fldOperatorActive, [fldOperatorDomainUser] = @fldOperatorDomainUser, [fldOperatorMSAGraderCode] = @fldOperatorMSAGraderCode, [fldOperatorDomainIdentifier] = @fldOperatorDomainIdentifier, [fldOperatorTimeoutMinutes] = @fldOperatorTimeoutMinutes, [OperatorPreviledge] = @OperatorPreviledge, [OperatorBarcode] = @OperatorBarcode WHERE [fldOperatorCode] = @fldOperatorCode"
                ' Only the command is disposed here; the connection stays open and remains the
                ' caller's after both success and failure.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = strfldOperatorName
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
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch exAbort As Threading.ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Update: Error updating record in table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update on the caller's open connection. It reads values exactly like the
    ''' other clsDrOperator overload and, like the overload above, takes no transaction and leaves
    ''' the connection open.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, drRow As clsDrOperator)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "UPDATE [Operator] SET [fldOperatorName] = @fldOperatorName, [fldOperatorPassword] = @fldOperatorPassword, [fldOperatorMaster] = @fldOperatorMaster, [fldOperatorActive] = @fldOperatorActive, [fldOperatorDomainUser] = @fldOperatorDomainUser, [fldOperatorMSAGraderCode] = @fldOperatorMSAGraderCode, [fldOperatorDomainIdentifier] = @fldOperatorDomainIdentifier, [fldOperatorTimeoutMinutes] = @fldOperatorTimeoutMinutes, [OperatorPreviledge] = @OperatorPreviledge, [OperatorBarcode] = @OperatorBarcode WHERE [fldOperatorCode] = @fldOperatorCode"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Here too the WHERE key comes from the row rather than from a separate
                    ' argument.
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
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch exAbort As Threading.ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Update: Error updating record in table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(scConnection As SqlConnection, shtfldOperatorCode As Short, ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim lstSet As New List(Of String)()
            Try
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, a parameter named "@OperatorBarcode" adds "[OperatorBarcode] =
                    ' @OperatorBarcode".
                    lstSet.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                strSQL = "UPDATE [Operator] SET " & String.Join(", ", lstSet.ToArray()) & " WHERE [fldOperatorCode] = @fldOperatorCode"
                ' The statement is fully built before the command exists, so a badly named
                ' parameter is rejected before anything is sent over the caller's connection.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    ' From here on, the caller's parameter objects belong to this command's
                    ' collection.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch exAbort As Threading.ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Update: Error updating record in table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full-row update enlisted in the caller's SqlTransaction on the caller's open connection;
    ''' stTransaction must belong to scConnection. The change becomes permanent only when the caller
    ''' commits, and this method neither commits nor rolls back.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, shtfldOperatorCode As Short, strfldOperatorName As String, strfldOperatorPassword As String, blnfldOperatorMaster As Boolean, blnfldOperatorActive As Boolean, strfldOperatorDomainUser As String, strfldOperatorMSAGraderCode As String, strfldOperatorDomainIdentifier As String, intfldOperatorTimeoutMinutes As Integer?, guidOperatorPreviledge As Guid?, strOperatorBarcode As String)
        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "UPDATE [Operator] SET [fldOperatorName] = @fldOperatorName, [fldOperatorPassword] = @fldOperatorPassword, [fldOperatorMaster] = @fldOperatorMaster, [fldOperatorActive] = @fldOperatorActive, [fldOperatorDomainUser] = @fldOperatorDomainUser, [fldOperatorMSAGraderCode] = @fldOperatorMSAGraderCode, [fldOperatorDomainIdentifier] = @fldOperatorDomainIdentifier, [fldOperatorTimeoutMinutes] = @fldOperatorTimeoutMinutes, [OperatorPreviledge] = @OperatorPreviledge, [OperatorBarcode] = @OperatorBarcode WHERE [fldOperatorCode] = @fldOperatorCode"
                ' Passing the transaction to the SqlCommand constructor is what enlists the
                ' statement; SqlClient refuses to run a command on a connection with a pending
                ' local transaction unless the command's transaction is set.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = strfldOperatorName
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
                    ' This method does not call Rollback when this fails; the wrapped exception
                    ' propagates and the caller decides what happens to stTransaction.
                    scCommand.ExecuteNonQuery()
                End Using
                Return
            Catch exAbort As Threading.ThreadAbortException
                objTrace.Exception(exAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Wrapping leaves the transaction and connection untouched, and both remain with
                ' the caller.
                Throw New ApplicationException("clsDbOperator.Update: Error updating record in table ""Operator"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
End Class
