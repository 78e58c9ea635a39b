' Writes rows of the ProductAdditional table through SqlClient commands. There is one insert that
' takes its key from the caller's row object. The Update overloads come in three shapes: from a
' row object, from one nullable argument per column, or for a chosen subset of columns passed as
' SqlParameter objects. Each update shape comes twice, once opening its own connection from
' g_strConnectionString and once running on a connection the caller supplies and keeps owning.
' Every method runs inside a TraceObject, logs any exception through it, rethrows
' ThreadAbortException unchanged and wraps all other exceptions in an ApplicationException that
' keeps the original as InnerException.
Option Explicit On
Option Strict On


Imports System.Data.SqlClient
Imports Valtatia.Logging
Imports GalneVan.clsDbProductAdditional.clsDrProductAdditional

Partial Public NotInheritable Class clsDbProductAdditional


    ''' <summary>
    ''' Inserts one row whose ProductAdditionalID is read from drRow rather than generated by the
    ''' database. It runs on the caller's connection and transaction: the connection must already be
    ''' open and belong to stTransaction, and nothing here opens, commits or closes it, so the
    ''' insert only becomes permanent when the caller commits.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrProductAdditional)
        ' The TraceObject is disposed on every exit path, after either catch block has logged
        ' through it.
        Using oTrace = New TraceObject
            Try
                ' Lists the key column plus the ten data columns; every placeholder in VALUES must
                ' have a matching Parameters.Add call below, or the server reports an undeclared
                ' variable.
                Const cstrInsertWithoutAutoKeysManual As String = "INSERT INTO [ProductAdditional] ([ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID]) VALUES (@ProductAdditionalID, @ProductLogDateTime, @ProductCode, @FreightCost, @ProductCoOLPercentage, @ProductCoOLDescription, @ProductCoOLLogo, @ProductAdditionalLabelName1, @ProductAdditionalLabelName2, @ProductCreated, @VehicleID)"

                Using cmdInsert As New SqlCommand(cstrInsertWithoutAutoKeysManual, scConnection, stTransaction)
                    ' Sixty seconds per statement; a slower insert raises a timeout SqlException,
                    ' which the general catch below wraps.
                    cmdInsert.CommandTimeout = 60
                    ' Each value is whatever the row indexer returns for the field name constant,
                    ' passed without any Nothing-to-DBNull mapping. A parameter whose Value is
                    ' Nothing counts as not supplied in SqlClient, so an absent value must already
                    ' be DBNull in the row for the column to be written as NULL.
                    cmdInsert.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductAdditionalID)
                    cmdInsert.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = drRow(FieldNameProductLogDateTime)
                    cmdInsert.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    cmdInsert.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = drRow(FieldNameFreightCost)
                    cmdInsert.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = drRow(FieldNameProductCoOLPercentage)
                    cmdInsert.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = drRow(FieldNameProductCoOLDescription)
                    cmdInsert.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = drRow(FieldNameProductCoOLLogo)
                    cmdInsert.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = drRow(FieldNameProductAdditionalLabelName1)
                    cmdInsert.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = drRow(FieldNameProductAdditionalLabelName2)
                    cmdInsert.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = drRow(FieldNameProductCreated)
                    cmdInsert.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = drRow(FieldNameVehicleID)

                    ' The affected-row count is discarded; a failure such as a duplicate key shows
                    ' up only as an exception.
                    cmdInsert.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ' Logged, then rethrown with a bare Throw so the abort keeps its type and stack
                ' instead of being wrapped by the general catch.
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                ' Wrapping keeps the SqlException as InnerException, so callers that catch
                ' ApplicationException can still inspect the server error number and message.
                Throw New ApplicationException("clsDbProductAdditional.Insert: Error inserting record to table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Overwrites every non-key column of the row matching guidProductAdditionalID, on a connection
    ''' of its own. A Nothing argument writes SQL NULL rather than leaving the column as it was; to
    ''' change only some columns, callers use the ParamArray overload.
    ''' </summary>
    Friend Shared Sub Update(ByVal guidProductAdditionalID As Guid, ByVal dtProductLogDateTime As Date?, ByVal strProductCode As String, ByVal decFreightCost As Decimal?, ByVal intProductCoOLPercentage As Integer?, ByVal strProductCoOLDescription As String, ByVal blnProductCoOLLogo As Boolean?, ByVal strProductAdditionalLabelName1 As String, ByVal strProductAdditionalLabelName2 As String, ByVal dtProductCreated As Date?, ByVal decVehicleID As Decimal?)
        Using oTrace = New TraceObject
            Try
                Const cstrUpdate As String = "UPDATE [ProductAdditional] SET [ProductLogDateTime] = @ProductLogDateTime, [ProductCode] = @ProductCode, [FreightCost] = @FreightCost, [ProductCoOLPercentage] = @ProductCoOLPercentage, [ProductCoOLDescription] = @ProductCoOLDescription, [ProductCoOLLogo] = @ProductCoOLLogo, [ProductAdditionalLabelName1] = @ProductAdditionalLabelName1, [ProductAdditionalLabelName2] = @ProductAdditionalLabelName2, [ProductCreated] = @ProductCreated, [VehicleID] = @VehicleID WHERE [ProductAdditionalID] = @ProductAdditionalID"

                ' The connection is opened here and released by the Using block, so this overload
                ' never runs inside a caller's transaction.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cmd As New SqlCommand(cstrUpdate, cn)
                        cmd.CommandTimeout = 60
                        ' The key is a non-nullable Guid and is the only parameter added without a
                        ' Nothing check.
                        cmd.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = guidProductAdditionalID

                        ' Each nullable argument becomes DBNull.Value when it has no value,
                        ' because SqlClient treats a Nothing value as a missing parameter and the
                        ' statement fails. For example, decFreightCost = Nothing stores NULL in
                        ' FreightCost, while 12.5 stores 12.5.
                        If dtProductLogDateTime Is Nothing Then
                            cmd.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = dtProductLogDateTime
                        End If

                        ' Only Nothing becomes NULL for strings; an empty string is stored as an
                        ' empty string, not as NULL.
                        If strProductCode Is Nothing Then
                            cmd.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                        End If

                        If decFreightCost Is Nothing Then
                            cmd.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = decFreightCost
                        End If

                        If intProductCoOLPercentage Is Nothing Then
                            cmd.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = intProductCoOLPercentage
                        End If

                        If strProductCoOLDescription Is Nothing Then
                            cmd.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = strProductCoOLDescription
                        End If

                        If blnProductCoOLLogo Is Nothing Then
                            cmd.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = blnProductCoOLLogo
                        End If

                        If strProductAdditionalLabelName1 Is Nothing Then
                            cmd.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = strProductAdditionalLabelName1
                        End If

                        If strProductAdditionalLabelName2 Is Nothing Then
                            cmd.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = strProductAdditionalLabelName2
                        End If

                        If dtProductCreated Is Nothing Then
                            cmd.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = dtProductCreated
                        End If

                        If decVehicleID Is Nothing Then
                            cmd.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = decVehicleID
                        End If


                        ' The affected-row count is not checked: an ID with no matching row
                        ' updates nothing and raises no error.
                        cmd.ExecuteNonQuery()
                    End Using

                    ' Dispose at End Using also closes the connection, including when
                    ' ExecuteNonQuery throws and this line is skipped.
                    cn.Close()
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                ' As in the insert, the abort is logged and rethrown unwrapped.
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                ' Any other failure, including a failed Open, is logged and wrapped with the
                ' original as InnerException.
                Throw New ApplicationException("clsDbProductAdditional.Update: Error updating record in table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Whole-row update that takes every value, including the key used in the WHERE clause, from
    ''' drRow, on its own connection; values are passed exactly as the row returns them.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrProductAdditional)
        Using oTrace = New TraceObject
            Try
                Const cstrUpdate As String = "UPDATE [ProductAdditional] SET [ProductLogDateTime] = @ProductLogDateTime, [ProductCode] = @ProductCode, [FreightCost] = @FreightCost, [ProductCoOLPercentage] = @ProductCoOLPercentage, [ProductCoOLDescription] = @ProductCoOLDescription, [ProductCoOLLogo] = @ProductCoOLLogo, [ProductAdditionalLabelName1] = @ProductAdditionalLabelName1, [ProductAdditionalLabelName2] = @ProductAdditionalLabelName2, [ProductCreated] = @ProductCreated, [VehicleID] = @VehicleID WHERE [ProductAdditionalID] = @ProductAdditionalID"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cmdUpdate As New SqlCommand(cstrUpdate, cn)
                        cmdUpdate.CommandTimeout = 60
                        ' The key read from the row selects which record is overwritten, so the
                        ' row must carry the ID of an existing record for anything to change.
                        cmdUpdate.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductAdditionalID)
                        cmdUpdate.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = drRow(FieldNameProductLogDateTime)
                        cmdUpdate.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                        cmdUpdate.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = drRow(FieldNameFreightCost)
                        cmdUpdate.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = drRow(FieldNameProductCoOLPercentage)
                        cmdUpdate.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = drRow(FieldNameProductCoOLDescription)
                        cmdUpdate.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = drRow(FieldNameProductCoOLLogo)
                        cmdUpdate.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = drRow(FieldNameProductAdditionalLabelName1)
                        cmdUpdate.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = drRow(FieldNameProductAdditionalLabelName2)
                        cmdUpdate.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = drRow(FieldNameProductCreated)
                        cmdUpdate.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = drRow(FieldNameVehicleID)

                        ' Zero matched rows goes unnoticed here, as in the other overloads.
                        cmdUpdate.ExecuteNonQuery()
                    End Using

                    cn.Close()
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Update: Error updating record in table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ' This method can update only specific fields.
    ' It uses parameters for all the given fields, for type safety.
    Friend Shared Sub Update(ByVal guidProductAdditionalID As Guid, ParamArray aspParams() As SqlParameter)
        ' Builds the SET list from the parameters themselves: column names come from the parameter
        ' names and only the values travel as parameters.
        Using oTrace = New TraceObject
            Dim strUpdate As String

            ' Collects one "[Column] = @Column" fragment per parameter, in the order the arguments
            ' were given.
            Dim alstrFieldNames As New System.Collections.Generic.List(Of String)

            Try
                ' Make sure all parameters start with "@".
                For Each sp As SqlParameter In aspParams
                    ' This check runs inside the Try, so its ApplicationException is caught by the
                    ' general handler below and arrives wrapped with the Update message prefix.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If

                    ' The column name is the parameter name with its leading '@' characters
                    ' trimmed and then bracketed. For example, a parameter "@FreightCost" yields
                    ' "[FreightCost] = @FreightCost", so each parameter name must match a column
                    ' of the table exactly.
                    alstrFieldNames.Add("[" & sp.ParameterName.TrimStart("@"c) & "]" & " = " & sp.ParameterName)
                Next

                ' Build the UPDATE SQL statement manually with params for all given fields.
                strUpdate = "UPDATE [ProductAdditional] SET " & String.Join(", ", alstrFieldNames.ToArray) & " WHERE [ProductAdditionalID] = @ProductAdditionalID"

                ' With parameters "@ProductCode" and "@VehicleID" the statement reads "UPDATE
                ' [ProductAdditional] SET [ProductCode] = @ProductCode, [VehicleID] = @VehicleID
                ' WHERE [ProductAdditionalID] = @ProductAdditionalID". With no parameters the SET
                ' list is empty, the server rejects the statement, and the error arrives wrapped.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using cmdUpdate As New SqlCommand(strUpdate, cn)
                        cmdUpdate.CommandTimeout = 60
                        ' The key parameter is added here, so callers pass only the columns to
                        ' change. Their SqlParameter objects are then added to this command's
                        ' collection as they are, and SqlClient rejects an instance already held
                        ' by another command's collection with an ArgumentException.
                        cmdUpdate.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = guidProductAdditionalID

                        ' Add all given parameters.
                        cmdUpdate.Parameters.AddRange(aspParams)

                        ' Columns not named by any parameter keep their stored values.
                        cmdUpdate.ExecuteNonQuery()
                    End Using

                    ' The Using block still closes the connection if an exception skips this line.
                    cn.Close()
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                ' Logged and rethrown unchanged.
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                ' Any failure, including an unknown column name derived from a parameter, is
                ' wrapped here with the original as InnerException.
                Throw New ApplicationException("clsDbProductAdditional.Update: Error updating record in table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Performs the same whole-row overwrite as the nullable-argument overload above, but on
    ''' scConnection, which must already be open and is left open. No transaction is attached to the
    ''' command, so SqlClient refuses to execute it on a connection that has a pending local
    ''' transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidProductAdditionalID As Guid, ByVal dtProductLogDateTime As Date?, ByVal strProductCode As String, ByVal decFreightCost As Decimal?, ByVal intProductCoOLPercentage As Integer?, ByVal strProductCoOLDescription As String, ByVal blnProductCoOLLogo As Boolean?, ByVal strProductAdditionalLabelName1 As String, ByVal strProductAdditionalLabelName2 As String, ByVal dtProductCreated As Date?, ByVal decVehicleID As Decimal?)
        Using oTrace = New TraceObject
            Try
                Const cstrUpdate As String = "UPDATE [ProductAdditional] SET [ProductLogDateTime] = @ProductLogDateTime, [ProductCode] = @ProductCode, [FreightCost] = @FreightCost, [ProductCoOLPercentage] = @ProductCoOLPercentage, [ProductCoOLDescription] = @ProductCoOLDescription, [ProductCoOLLogo] = @ProductCoOLLogo, [ProductAdditionalLabelName1] = @ProductAdditionalLabelName1, [ProductAdditionalLabelName2] = @ProductAdditionalLabelName2, [ProductCreated] = @ProductCreated, [VehicleID] = @VehicleID WHERE [ProductAdditionalID] = @ProductAdditionalID"

                ' The command borrows the caller's connection; disposing the command at End Using
                ' does not close it.
                Using cmd As New SqlCommand(cstrUpdate, scConnection)
                    cmd.CommandTimeout = 60
                    ' SqlClient binds parameters by name, so the order of these Add calls does not
                    ' matter to the statement.
                    cmd.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = guidProductAdditionalID

                    ' Nothing maps to DBNull.Value exactly as in the own-connection overload, so
                    ' both write the same column values for the same arguments.
                    If dtProductLogDateTime Is Nothing Then
                        cmd.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = dtProductLogDateTime
                    End If

                    If strProductCode Is Nothing Then
                        cmd.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    End If

                    If decFreightCost Is Nothing Then
                        cmd.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = decFreightCost
                    End If

                    If intProductCoOLPercentage Is Nothing Then
                        cmd.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = intProductCoOLPercentage
                    End If

                    If strProductCoOLDescription Is Nothing Then
                        cmd.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = strProductCoOLDescription
                    End If

                    If blnProductCoOLLogo Is Nothing Then
                        cmd.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = blnProductCoOLLogo
                    End If

                    If strProductAdditionalLabelName1 Is Nothing Then
                        cmd.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = strProductAdditionalLabelName1
                    End If

                    If strProductAdditionalLabelName2 Is Nothing Then
                        cmd.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = strProductAdditionalLabelName2
                    End If

                    If dtProductCreated Is Nothing Then
                        cmd.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = dtProductCreated
                    End If

                    If decVehicleID Is Nothing Then
                        cmd.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmd.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = decVehicleID
                    End If


                    ' The caller's connection stays open after this call; closing it is left to
                    ' the caller.
                    cmd.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ' The abort is logged and passed through unwrapped.
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                ' Other failures are wrapped, with the original kept as InnerException.
                Throw New ApplicationException("clsDbProductAdditional.Update: Error updating record in table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Whole-row update from drRow on the caller's open connection, which is neither opened, closed
    ''' nor given a transaction here.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrProductAdditional)
        Using oTrace = New TraceObject
            Try
                Const cstrUpdate As String = "UPDATE [ProductAdditional] SET [ProductLogDateTime] = @ProductLogDateTime, [ProductCode] = @ProductCode, [FreightCost] = @FreightCost, [ProductCoOLPercentage] = @ProductCoOLPercentage, [ProductCoOLDescription] = @ProductCoOLDescription, [ProductCoOLLogo] = @ProductCoOLLogo, [ProductAdditionalLabelName1] = @ProductAdditionalLabelName1, [ProductAdditionalLabelName2] = @ProductAdditionalLabelName2, [ProductCreated] = @ProductCreated, [VehicleID] = @VehicleID WHERE [ProductAdditionalID] = @ProductAdditionalID"

                Using cmdUpdate As New SqlCommand(cstrUpdate, scConnection)
                    cmdUpdate.CommandTimeout = 60
                    ' The key and values come straight from the row indexer, so unset values must
                    ' already be DBNull in the row.
                    cmdUpdate.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductAdditionalID)
                    cmdUpdate.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = drRow(FieldNameProductLogDateTime)
                    cmdUpdate.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    cmdUpdate.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = drRow(FieldNameFreightCost)
                    cmdUpdate.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = drRow(FieldNameProductCoOLPercentage)
                    cmdUpdate.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = drRow(FieldNameProductCoOLDescription)
                    cmdUpdate.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = drRow(FieldNameProductCoOLLogo)
                    cmdUpdate.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = drRow(FieldNameProductAdditionalLabelName1)
                    cmdUpdate.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = drRow(FieldNameProductAdditionalLabelName2)
                    cmdUpdate.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = drRow(FieldNameProductCreated)
                    cmdUpdate.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = drRow(FieldNameVehicleID)

                    ' As elsewhere, a key that matches no row changes nothing and raises no error.
                    cmdUpdate.ExecuteNonQuery()
                End Using


            Catch exThreadAbort As Threading.ThreadAbortException
                ' Logged and rethrown unchanged.
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                ' Wrapped with the same Update prefix as the other overloads, so the message alone
                ' doesn't tell which overload failed.
                Throw New ApplicationException("clsDbProductAdditional.Update: Error updating record in table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ' This method can update only specific fields.
    ' It uses parameters for all the given fields, for type safety.
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidProductAdditionalID As Guid, ParamArray aspParams() As SqlParameter)
        ' Subset update on the caller's open connection; it builds the statement the same way as
        ' the own-connection ParamArray overload.
        Using oTrace = New TraceObject
            Dim strUpdate As String

            Dim alstrFieldNames As New System.Collections.Generic.List(Of String)

            Try
                ' Make sure all parameters start with "@".
                For Each sp As SqlParameter In aspParams
                    ' A name without a leading '@' stops the build before any SQL runs, and the
                    ' general catch rewraps the error.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If

                    ' For example, "@ProductCoOLLogo" yields "[ProductCoOLLogo] =
                    ' @ProductCoOLLogo"; the fragments are joined with ", " in argument order.
                    alstrFieldNames.Add("[" & sp.ParameterName.TrimStart("@"c) & "]" & " = " & sp.ParameterName)
                Next

                ' Build the UPDATE SQL statement manually with params for all given fields.
                strUpdate = "UPDATE [ProductAdditional] SET " & String.Join(", ", alstrFieldNames.ToArray) & " WHERE [ProductAdditionalID] = @ProductAdditionalID"

                ' No transaction is attached, so SqlClient refuses to run this on a connection
                ' with a pending local transaction.
                Using cmdUpdate As New SqlCommand(strUpdate, scConnection)
                    cmdUpdate.CommandTimeout = 60
                    cmdUpdate.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = guidProductAdditionalID

                    ' Add all given parameters.
                    cmdUpdate.Parameters.AddRange(aspParams)

                    ' The connection is left open for the caller afterwards.
                    cmdUpdate.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ' The abort is logged and rethrown as it is.
                oTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                oTrace.Exception(ex)
                ' Wrapped with the original as InnerException, like every other failure in these
                ' methods.
                Throw New ApplicationException("clsDbProductAdditional.Update: Error updating record in table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
