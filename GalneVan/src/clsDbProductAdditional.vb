' Writes one row to the ProductAdditional table through four insert routines that differ in who
' owns the connection and where the values come from. The two Insert overloads that take separate
' arguments turn each Nothing string or empty Nullable into DBNull before binding. The two
' InsertManualKeys routines copy every column out of a row object, looked up by the FieldName
' constants. The routines without a connection argument open and close their own connection from
' g_strConnectionString, while the others run on a caller's connection, and the last one also runs
' inside a caller's transaction. All four use the same INSERT text, a 60-second timeout and the
' same pattern for logging and wrapping exceptions.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductAdditional

    'The clsDbProductAdditional class implements Create, Read, Update and Delete functions (CRUD) for table "ProductAdditional".
    'CRUD is based on the choice of Primary Key in table "ProductAdditional" which is "ProductAdditionalID".

    'Server name column names:
    Public Const FieldNameProductAdditionalID As String = "ProductAdditionalID"
    ''' <summary>
    ''' Each FieldName constant gives a column name, and the FieldType constant after it gives that
    ''' column's SQL Server type. The InsertManualKeys routines read row values by the FieldName
    ''' constants. The SQL text and every Parameters.Add call spell out the names and SqlDbType
    ''' values literally, so renaming or retyping a column means changing the constant, the INSERT
    ''' text and each Add call together.
    ''' </summary>
    Public Const FieldTypeProductAdditionalID As SqlDbType = SqlDbType.UniqueIdentifier
    Public Const FieldNameProductLogDateTime As String = "ProductLogDateTime"
    ''' <summary>
    ''' DateTime here maps to SQL Server datetime, which only holds years 1753 to 9999, so any .NET
    ''' DateTime bound to these columns has to fall inside that range.
    ''' </summary>
    Public Const FieldTypeProductLogDateTime As SqlDbType = SqlDbType.DateTime
    Public Const FieldNameProductCode As String = "ProductCode"
    Public Const FieldTypeProductCode As SqlDbType = SqlDbType.NVarChar
    Public Const FieldNameFreightCost As String = "FreightCost"
    Public Const FieldTypeFreightCost As SqlDbType = SqlDbType.Decimal
    Public Const FieldNameProductCoOLPercentage As String = "ProductCoOLPercentage"
    Public Const FieldTypeProductCoOLPercentage As SqlDbType = SqlDbType.Int
    Public Const FieldNameProductCoOLDescription As String = "ProductCoOLDescription"
    Public Const FieldTypeProductCoOLDescription As SqlDbType = SqlDbType.NVarChar
    Public Const FieldNameProductCoOLLogo As String = "ProductCoOLLogo"
    ''' <summary>
    ''' Bit column: True or False is stored as 1 or 0. An empty Nullable is stored as NULL rather
    ''' than 0, so "not set" and False stay distinct in the table.
    ''' </summary>
    Public Const FieldTypeProductCoOLLogo As SqlDbType = SqlDbType.Bit
    Public Const FieldNameProductAdditionalLabelName1 As String = "ProductAdditionalLabelName1"
    Public Const FieldTypeProductAdditionalLabelName1 As SqlDbType = SqlDbType.NVarChar
    Public Const FieldNameProductAdditionalLabelName2 As String = "ProductAdditionalLabelName2"
    Public Const FieldTypeProductAdditionalLabelName2 As SqlDbType = SqlDbType.NVarChar
    Public Const FieldNameProductCreated As String = "ProductCreated"
    Public Const FieldTypeProductCreated As SqlDbType = SqlDbType.DateTime
    Public Const FieldNameVehicleID As String = "VehicleID"
    ''' <summary>
    ''' VehicleID is typed Decimal, and every routine binds it as SqlDbType.Decimal, so callers pass
    ''' a Nullable(Of Decimal) rather than an integer type.
    ''' </summary>
    Public Const FieldTypeVehicleID As SqlDbType = SqlDbType.Decimal

    ''' <summary>
    ''' Inserts one row on a connection it opens itself, so the statement runs outside any
    ''' transaction the caller may hold; use the overload that takes a transaction to group it with
    ''' other statements. The ProductAdditionalID key is a non-nullable Guid that the caller must
    ''' supply, because nothing here generates one. A key that already exists makes the INSERT fail,
    ''' and the server error reaches the caller wrapped in an ApplicationException.
    ''' </summary>
    Friend Shared Sub Insert(ByVal guidProductAdditionalID As System.Guid, ByVal dtProductLogDateTime As System.Nullable(Of System.DateTime), ByVal strProductCode As System.String, ByVal decFreightCost As System.Nullable(Of System.Decimal), ByVal intProductCoOLPercentage As System.Nullable(Of System.Int32), ByVal strProductCoOLDescription As System.String, ByVal blnProductCoOLLogo As System.Nullable(Of System.Boolean), ByVal strProductAdditionalLabelName1 As System.String, ByVal strProductAdditionalLabelName2 As System.String, ByVal dtProductCreated As System.Nullable(Of System.DateTime), ByVal decVehicleID As System.Nullable(Of System.Decimal))
        ' The trace object encloses the whole Try, so it is still alive when either catch block
        ' logs through it and is disposed only after the rethrow leaves the block.
        Using objTraceObj As New modPerformance.TraceObject()
            Try
                'create SQL command text:
                Dim strCmdInsert As String = "INSERT INTO [ProductAdditional] ([ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID]) VALUES (@ProductAdditionalID, @ProductLogDateTime, @ProductCode, @FreightCost, @ProductCoOLPercentage, @ProductCoOLDescription, @ProductCoOLLogo, @ProductAdditionalLabelName1, @ProductAdditionalLabelName2, @ProductCreated, @VehicleID)"
                'open database connection:
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened before the command is built because ExecuteNonQuery
                    ' needs an open connection. If the open fails, the general catch below wraps
                    ' that error like any other.
                    scConnection.Open()
                    'create a command with parameters:
                    Using scCommand As New SqlCommand(strCmdInsert, scConnection)
                        ' Sixty seconds replaces the SqlCommand default of 30. A timeout raises a
                        ' SqlException, which reaches the caller wrapped in ApplicationException.
                        scCommand.CommandTimeout = 60
                        'add parameters and their values:
                        scCommand.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = guidProductAdditionalID
                        ' The same pattern is repeated for every nullable column: an empty
                        ' Nullable or a Nothing string is sent as DBNull.Value so the column gets
                        ' SQL NULL, and otherwise the boxed value is sent. A parameter whose Value
                        ' stayed Nothing would not be sent at all, and the statement would fail
                        ' because that parameter was not supplied, so the explicit DBNull is
                        ' required.
                        If Not dtProductLogDateTime.HasValue Then
                            scCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            ' When HasValue is true, the boxed Nullable carries the plain
                            ' DateTime. A value outside the datetime range, such as
                            ' DateTime.MinValue, makes the execute fail and comes back as an
                            ' ApplicationException.
                            scCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = dtProductLogDateTime
                        End If
                        ' Only Nothing counts as missing here. An empty string "" passes this
                        ' check and is stored as an empty NVARCHAR rather than NULL, so callers
                        ' who want NULL must pass Nothing.
                        If strProductCode Is Nothing Then
                            scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                        End If
                        ' Example: decFreightCost = 12.50D is bound as 12.50, while an unset
                        ' decFreightCost gives NULL.
                        If Not decFreightCost.HasValue Then
                            scCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = decFreightCost
                        End If
                        ' Example: intProductCoOLPercentage = 75 binds as the integer 75. Nothing
                        ' in this code limits the range, so values such as 150 or -5 reach the
                        ' server as they are.
                        If Not intProductCoOLPercentage.HasValue Then
                            scCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = intProductCoOLPercentage
                        End If
                        If strProductCoOLDescription Is Nothing Then
                            scCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = strProductCoOLDescription
                        End If
                        If Not blnProductCoOLLogo.HasValue Then
                            scCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = blnProductCoOLLogo
                        End If
                        If strProductAdditionalLabelName1 Is Nothing Then
                            scCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = strProductAdditionalLabelName1
                        End If
                        If strProductAdditionalLabelName2 Is Nothing Then
                            scCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = strProductAdditionalLabelName2
                        End If
                        ' ProductCreated comes from the caller like every other column; this
                        ' routine stamps no time of its own, so an unset value is stored as NULL.
                        If Not dtProductCreated.HasValue Then
                            scCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = dtProductCreated
                        End If
                        ' Parameters are matched to the @ placeholders by name, so the order of
                        ' these Add calls does not matter, but each name must match its
                        ' placeholder in the INSERT text exactly.
                        If Not decVehicleID.HasValue Then
                            scCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = decVehicleID
                        End If
                        'execute the command:
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' On the normal path, Close releases the connection. When an exception skips
                    ' Close, leaving the Using block disposes the connection, so it is released
                    ' either way.
                    scConnection.Close()
                End Using
            Catch Exc As Threading.ThreadAbortException
                ' This catch comes before the general one because ThreadAbortException derives
                ' from Exception and would otherwise be caught and wrapped there.
                objTraceObj.Exception(Exc)
                ' A bare Throw rethrows with the original type and stack trace intact. On .NET
                ' Framework the abort is raised again at the end of the catch block anyway, so
                ' wrapping it would change nothing.
                Throw
            Catch Exc As Exception
                objTraceObj.Exception(Exc)
                ' Every other failure, such as an open, timeout, constraint or duplicate-key
                ' error, is logged and then replaced by an ApplicationException. Its message
                ' starts with the method and table names and appends the original message, and the
                ' original exception is kept as InnerException. Callers that catch SqlException
                ' directly will not match at this level and must inspect InnerException instead.
                Throw New ApplicationException("clsDbProductAdditional.Insert: Error inserting record to table ""ProductAdditional"": " & Exc.Message, Exc)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the values held in drRow, opening and closing its own connection like the first
    ''' Insert. Each value is read with drRow.Item and a FieldName constant and bound as it is, with
    ''' no Nothing-to-DBNull step. The row must therefore already hold DBNull for empty columns,
    ''' because a Nothing value would leave its parameter unsent and fail the execute.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDbProductAdditional.clsDrProductAdditional)
        Using objTraceObj As New modPerformance.TraceObject()
            Try
                'create SQL command text:
                Dim strCmdInsert As String = "INSERT INTO [ProductAdditional] ([ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID]) VALUES (@ProductAdditionalID, @ProductLogDateTime, @ProductCode, @FreightCost, @ProductCoOLPercentage, @ProductCoOLDescription, @ProductCoOLLogo, @ProductAdditionalLabelName1, @ProductAdditionalLabelName2, @ProductCreated, @VehicleID)"
                'open database connection:
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    'create a command with parameters:
                    Using scCommand As New SqlCommand(strCmdInsert, scConnection)
                        scCommand.CommandTimeout = 60
                        'add parameters and their values:
                        scCommand.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameProductAdditionalID)
                        ' The row's object value, including DBNull, goes to SqlClient unchanged
                        ' and is converted to the SqlDbType named in the same call. A value that
                        ' cannot convert, such as text for FreightCost, fails when the command
                        ' executes and is wrapped like any other error.
                        scCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = drRow.Item(FieldNameProductLogDateTime)
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductCode)
                        scCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = drRow.Item(FieldNameFreightCost)
                        scCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = drRow.Item(FieldNameProductCoOLPercentage)
                        scCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductCoOLDescription)
                        scCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = drRow.Item(FieldNameProductCoOLLogo)
                        scCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductAdditionalLabelName1)
                        scCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductAdditionalLabelName2)
                        scCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = drRow.Item(FieldNameProductCreated)
                        scCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = drRow.Item(FieldNameVehicleID)
                        'execute the command:
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Same release rule as in the first Insert: Close on success, and disposal by
                    ' the Using block if an exception skips it.
                    scConnection.Close()
                End Using
            Catch Exc As Threading.ThreadAbortException
                objTraceObj.Exception(Exc)
                Throw
            Catch Exc As Exception
                objTraceObj.Exception(Exc)
                ' The message text matches the one used by the Insert overloads, so the message
                ' alone does not show which routine failed; the exception's stack trace does.
                Throw New ApplicationException("clsDbProductAdditional.Insert: Error inserting record to table ""ProductAdditional"": " & Exc.Message, Exc)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Does the same insert as the first overload, but on a connection the caller owns. The caller
    ''' must open the connection before the call and close it afterwards, because this routine
    ''' neither opens nor closes it and disposes only the command. Passing one already open
    ''' connection lets several inserts share it without reconnecting for each.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal guidProductAdditionalID As System.Guid, ByVal dtProductLogDateTime As System.Nullable(Of System.DateTime), ByVal strProductCode As System.String, ByVal decFreightCost As System.Nullable(Of System.Decimal), ByVal intProductCoOLPercentage As System.Nullable(Of System.Int32), ByVal strProductCoOLDescription As System.String, ByVal blnProductCoOLLogo As System.Nullable(Of System.Boolean), ByVal strProductAdditionalLabelName1 As System.String, ByVal strProductAdditionalLabelName2 As System.String, ByVal dtProductCreated As System.Nullable(Of System.DateTime), ByVal decVehicleID As System.Nullable(Of System.Decimal))
        Using objTraceObj As New modPerformance.TraceObject()
            Try
                'create SQL command text:
                Dim strCmdInsert As String = "INSERT INTO [ProductAdditional] ([ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID]) VALUES (@ProductAdditionalID, @ProductLogDateTime, @ProductCode, @FreightCost, @ProductCoOLPercentage, @ProductCoOLDescription, @ProductCoOLLogo, @ProductAdditionalLabelName1, @ProductAdditionalLabelName2, @ProductCreated, @VehicleID)"
                'create a command with parameters:
                Using scCommand As New SqlCommand(strCmdInsert, scConnection)
                    ' Same 60-second timeout as the other routines, so a slow insert fails the
                    ' same way whichever overload is used.
                    scCommand.CommandTimeout = 60
                    'add parameters and their values:
                    scCommand.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = guidProductAdditionalID
                    ' Same DBNull mapping as in the first Insert. The three routines that take
                    ' separate arguments repeat this block, so they must be changed together when
                    ' a column is added or retyped.
                    If Not dtProductLogDateTime.HasValue Then
                        scCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = dtProductLogDateTime
                    End If
                    If strProductCode Is Nothing Then
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If Not decFreightCost.HasValue Then
                        scCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = decFreightCost
                    End If
                    If Not intProductCoOLPercentage.HasValue Then
                        scCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = intProductCoOLPercentage
                    End If
                    If strProductCoOLDescription Is Nothing Then
                        scCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = strProductCoOLDescription
                    End If
                    If Not blnProductCoOLLogo.HasValue Then
                        scCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = blnProductCoOLLogo
                    End If
                    If strProductAdditionalLabelName1 Is Nothing Then
                        scCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = strProductAdditionalLabelName1
                    End If
                    If strProductAdditionalLabelName2 Is Nothing Then
                        scCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = strProductAdditionalLabelName2
                    End If
                    If Not dtProductCreated.HasValue Then
                        scCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = dtProductCreated
                    End If
                    If Not decVehicleID.HasValue Then
                        scCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = decVehicleID
                    End If
                    'execute the command:
                    scCommand.ExecuteNonQuery()
                End Using
            Catch Exc As Threading.ThreadAbortException
                ' After a failure the connection is left in whatever state the error produced.
                ' Ownership stays with the caller, who must still close it.
                objTraceObj.Exception(Exc)
                Throw
            Catch Exc As Exception
                objTraceObj.Exception(Exc)
                Throw New ApplicationException("clsDbProductAdditional.Insert: Error inserting record to table ""ProductAdditional"": " & Exc.Message, Exc)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Binds the row's values as they are, like the other InsertManualKeys, but on a caller-owned
    ''' connection that must already be open and is left open afterwards.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDbProductAdditional.clsDrProductAdditional)
        Using objTraceObj As New modPerformance.TraceObject()
            Try
                'create SQL command text:
                Dim strCmdInsert As String = "INSERT INTO [ProductAdditional] ([ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID]) VALUES (@ProductAdditionalID, @ProductLogDateTime, @ProductCode, @FreightCost, @ProductCoOLPercentage, @ProductCoOLDescription, @ProductCoOLLogo, @ProductAdditionalLabelName1, @ProductAdditionalLabelName2, @ProductCreated, @VehicleID)"
                'create a command with parameters:
                Using scCommand As New SqlCommand(strCmdInsert, scConnection)
                    scCommand.CommandTimeout = 60
                    'add parameters and their values:
                    scCommand.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameProductAdditionalID)
                    ' As in the other InsertManualKeys, each value is copied as the row returns
                    ' it, and empty columns must already be DBNull.
                    scCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = drRow.Item(FieldNameProductLogDateTime)
                    scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductCode)
                    scCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = drRow.Item(FieldNameFreightCost)
                    scCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = drRow.Item(FieldNameProductCoOLPercentage)
                    scCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductCoOLDescription)
                    scCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = drRow.Item(FieldNameProductCoOLLogo)
                    scCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductAdditionalLabelName1)
                    scCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductAdditionalLabelName2)
                    scCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = drRow.Item(FieldNameProductCreated)
                    scCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = drRow.Item(FieldNameVehicleID)
                    'execute the command:
                    scCommand.ExecuteNonQuery()
                End Using
            Catch Exc As Threading.ThreadAbortException
                objTraceObj.Exception(Exc)
                Throw
            Catch Exc As Exception
                objTraceObj.Exception(Exc)
                Throw New ApplicationException("clsDbProductAdditional.Insert: Error inserting record to table ""ProductAdditional"": " & Exc.Message, Exc)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the insert inside the caller's transaction because the command is created with
    ''' stTransaction, so the row becomes permanent only when the caller commits and disappears on
    ''' rollback. SqlClient requires a command on a connection with a pending local transaction to
    ''' carry that transaction, and stTransaction must belong to scConnection. Otherwise
    ''' ExecuteNonQuery throws InvalidOperationException, which arrives wrapped as
    ''' ApplicationException.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidProductAdditionalID As System.Guid, ByVal dtProductLogDateTime As System.Nullable(Of System.DateTime), ByVal strProductCode As System.String, ByVal decFreightCost As System.Nullable(Of System.Decimal), ByVal intProductCoOLPercentage As System.Nullable(Of System.Int32), ByVal strProductCoOLDescription As System.String, ByVal blnProductCoOLLogo As System.Nullable(Of System.Boolean), ByVal strProductAdditionalLabelName1 As System.String, ByVal strProductAdditionalLabelName2 As System.String, ByVal dtProductCreated As System.Nullable(Of System.DateTime), ByVal decVehicleID As System.Nullable(Of System.Decimal))
        Using objTraceObj As New modPerformance.TraceObject()
            Try
                'create SQL command text:
                Dim strCmdInsert As String = "INSERT INTO [ProductAdditional] ([ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID]) VALUES (@ProductAdditionalID, @ProductLogDateTime, @ProductCode, @FreightCost, @ProductCoOLPercentage, @ProductCoOLDescription, @ProductCoOLLogo, @ProductAdditionalLabelName1, @ProductAdditionalLabelName2, @ProductCreated, @VehicleID)"
                'create a command with parameters:
                Using scCommand As New SqlCommand(strCmdInsert, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    'add parameters and their values:
                    scCommand.Parameters.Add("@ProductAdditionalID", SqlDbType.UniqueIdentifier).Value = guidProductAdditionalID
                    ' Same DBNull mapping as the other overloads; only the connection and
                    ' transaction handling differs.
                    If Not dtProductLogDateTime.HasValue Then
                        scCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductLogDateTime", SqlDbType.DateTime).Value = dtProductLogDateTime
                    End If
                    If strProductCode Is Nothing Then
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If Not decFreightCost.HasValue Then
                        scCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@FreightCost", SqlDbType.Decimal).Value = decFreightCost
                    End If
                    If Not intProductCoOLPercentage.HasValue Then
                        scCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCoOLPercentage", SqlDbType.Int).Value = intProductCoOLPercentage
                    End If
                    If strProductCoOLDescription Is Nothing Then
                        scCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCoOLDescription", SqlDbType.NVarChar).Value = strProductCoOLDescription
                    End If
                    If Not blnProductCoOLLogo.HasValue Then
                        scCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCoOLLogo", SqlDbType.Bit).Value = blnProductCoOLLogo
                    End If
                    If strProductAdditionalLabelName1 Is Nothing Then
                        scCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductAdditionalLabelName1", SqlDbType.NVarChar).Value = strProductAdditionalLabelName1
                    End If
                    If strProductAdditionalLabelName2 Is Nothing Then
                        scCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductAdditionalLabelName2", SqlDbType.NVarChar).Value = strProductAdditionalLabelName2
                    End If
                    If Not dtProductCreated.HasValue Then
                        scCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCreated", SqlDbType.DateTime).Value = dtProductCreated
                    End If
                    If Not decVehicleID.HasValue Then
                        scCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@VehicleID", SqlDbType.Decimal).Value = decVehicleID
                    End If
                    'execute the command:
                    scCommand.ExecuteNonQuery()
                End Using
            Catch Exc As Threading.ThreadAbortException
                objTraceObj.Exception(Exc)
                Throw
            Catch Exc As Exception
                objTraceObj.Exception(Exc)
                ' This routine never commits or rolls back, so after this exception the
                ' transaction is still pending and the caller must decide whether to roll it back.
                Throw New ApplicationException("clsDbProductAdditional.Insert: Error inserting record to table ""ProductAdditional"": " & Exc.Message, Exc)
            End Try
        End Using
    End Sub

End Class
