Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosOnSpecial

    ' Field names.

    ''' <summary>
    ''' Insert a record and return values for the automatic key fields.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosOnSpecial)
        ' scConnection must be open. drRow is changed in place and gains its new ID only after
        ' both statements succeed.
        Using TraceObject As New TraceObject
            Try
                Dim strSql As String

                ' Insert record.
                strSql = "INSERT INTO [PosOnSpecial] ([ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]) VALUES (@ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted)"
                ' The insert runs on the caller's connection and transaction. Nothing here
                ' commits, rolls back or closes them.
                Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    ' Commands here allow 60 seconds instead of the SqlCommand default of 30.
                    scCmd.CommandTimeout = 60
                    ' Values come from drRow as they stand. [ID] is left out so the table
                    ' generates it, and it is read back afterwards.
                    scCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                    scCmd.Parameters.Add("@DateStart", SqlDbType.Date).Value = drRow(FieldNameDateStart)
                    scCmd.Parameters.Add("@DateEnd", SqlDbType.Date).Value = drRow(FieldNameDateEnd)
                    scCmd.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = drRow(FieldNamePriceIncTax)
                    scCmd.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                    scCmd.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = drRow(FieldNameIsDeleted)
                    scCmd.ExecuteNonQuery()
                End Using

                ' Retrieve autoincrement ID.
                Using scCmd As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    ' This must stay on the same connection and transaction as the insert.
                    ' @@Identity is scoped to the session, so a query on another connection would
                    ' not return the key just generated. The value read back overwrites the ID
                    ' held in drRow.
                    drRow(FieldNameID) = scCmd.ExecuteScalar
                End Using
            Catch exThread As Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                ' Every other error is logged, then rethrown as an ApplicationException naming the
                ' method and the table, with the original kept as InnerException.
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.InsertAutoKeys: Error inserting record to table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Insert a record.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosOnSpecial)
        Using TraceObject As New TraceObject
            Try
                Dim strSql As String

                ' Insert record.
                strSql = "INSERT INTO [PosOnSpecial] ([ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]) VALUES (@ID, @ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted)"
                Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    ' [ID] is taken from the row instead of being generated, so the caller must
                    ' set it before calling.
                    scCmd.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                    scCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                    scCmd.Parameters.Add("@DateStart", SqlDbType.Date).Value = drRow(FieldNameDateStart)
                    scCmd.Parameters.Add("@DateEnd", SqlDbType.Date).Value = drRow(FieldNameDateEnd)
                    scCmd.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = drRow(FieldNamePriceIncTax)
                    scCmd.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                    scCmd.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = drRow(FieldNameIsDeleted)
                    scCmd.ExecuteNonQuery()
                End Using
            Catch exThread As Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Insert: Error inserting record to table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update a record.
    ''' </summary>
    Friend Shared Sub Update(ByVal intID As Integer, ByVal strProductCode As String, ByVal dtDateStart As Date?, ByVal dtDateEnd As Date?, ByVal decPriceIncTax As Decimal, ByVal blnEnabled As Boolean, ByVal blnIsDeleted As Boolean)
        ' Every column of the record is overwritten with the values given, so callers pass all of
        ' them, not just the changed ones. To change only some columns, use the ParamArray
        ' overload.
        Using TraceObject As New TraceObject
            Try
                Dim strSql As String

                ' Open connection.
                strSql = "UPDATE [PosOnSpecial] SET [ProductCode] = @ProductCode, [DateStart] = @DateStart, [DateEnd] = @DateEnd, [PriceIncTax] = @PriceIncTax, [Enabled] = @Enabled, [IsDeleted] = @IsDeleted WHERE [ID] = @ID"
                ' This overload owns its connection. It opens one from g_strConnectionString with
                ' no transaction, so the update is committed as soon as it runs.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Update record.
                    Using scCmd As New SqlCommand(strSql, scConnection)
                        scCmd.CommandTimeout = 60
                        scCmd.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                        scCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                        ' A Nothing date is sent as DBNull.Value because a parameter whose Value
                        ' is Nothing counts as not supplied and the command fails. NULL has to be
                        ' given explicitly.
                        If dtDateStart Is Nothing Then
                            scCmd.Parameters.Add("@DateStart", SqlDbType.Date).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@DateStart", SqlDbType.Date).Value = dtDateStart
                        End If
                        If dtDateEnd Is Nothing Then
                            scCmd.Parameters.Add("@DateEnd", SqlDbType.Date).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@DateEnd", SqlDbType.Date).Value = dtDateEnd
                        End If
                        scCmd.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = decPriceIncTax
                        scCmd.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                        scCmd.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = blnIsDeleted
                        scCmd.ExecuteNonQuery()
                    End Using

                    ' Close connection.
                    scConnection.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Update: Error updating record in table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update a record.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPosOnSpecial)
        Using TraceObject As New TraceObject
            Try
                Dim strSql As String

                ' Open connection.
                strSql = "UPDATE [PosOnSpecial] SET [ProductCode] = @ProductCode, [DateStart] = @DateStart, [DateEnd] = @DateEnd, [PriceIncTax] = @PriceIncTax, [Enabled] = @Enabled, [IsDeleted] = @IsDeleted WHERE [ID] = @ID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Update record.
                    Using scCmd As New SqlCommand(strSql, scConnection)
                        scCmd.CommandTimeout = 60
                        scCmd.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                        scCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                        ' Values pass straight from the row. A null column in a data row already
                        ' reads as DBNull, which is why the Nothing checks of the value-taking
                        ' overloads are not repeated here.
                        scCmd.Parameters.Add("@DateStart", SqlDbType.Date).Value = drRow(FieldNameDateStart)
                        scCmd.Parameters.Add("@DateEnd", SqlDbType.Date).Value = drRow(FieldNameDateEnd)
                        scCmd.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = drRow(FieldNamePriceIncTax)
                        scCmd.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                        scCmd.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = drRow(FieldNameIsDeleted)
                        scCmd.ExecuteNonQuery()
                    End Using

                    ' Close connection.
                    scConnection.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Update: Error updating record in table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update a record.
    ''' </summary>
    Friend Shared Sub Update(ByVal intID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        Using TraceObject As New TraceObject
            Dim strSql As String
            Dim colSql As New List(Of String)
            Try

                ' Generate SQL.
                For Each spParam As SqlParameter In aspParams
                    ' Each name must start with "@". The column is the name with its leading "@"
                    ' trimmed, so "@PriceIncTax" yields "[PriceIncTax] = @PriceIncTax". This check
                    ' sits inside the Try, so its ApplicationException is wrapped again by the
                    ' handler below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    colSql.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam
                ' With no parameters the SET list is empty, so the statement is not valid SQL and
                ' the server rejects it at ExecuteNonQuery. If no row has [ID] = @ID, nothing
                ' changes and no error is raised, because the affected row count is not checked.
                strSql = "UPDATE [PosOnSpecial] SET " & String.Join(", ", colSql.ToArray) & " WHERE [ID] = @ID"

                ' Open connection.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' Update record.
                    Using scCmd As New SqlCommand(strSql, scConnection)
                        scCmd.CommandTimeout = 60
                        ' @ID is always added here from intID, ahead of the caller's parameters.
                        ' The caller's parameters only feed the SET list, and the WHERE clause
                        ' uses this one.
                        scCmd.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                        scCmd.Parameters.AddRange(aspParams)
                        scCmd.ExecuteNonQuery()
                    End Using

                    ' Close connection.
                    scConnection.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Update: Error updating record in table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update a record.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intID As Integer, ByVal strProductCode As String, ByVal dtDateStart As Date?, ByVal dtDateEnd As Date?, ByVal decPriceIncTax As Decimal, ByVal blnEnabled As Boolean, ByVal blnIsDeleted As Boolean)
        Using TraceObject As New TraceObject
            Try
                Dim strSql As String

                ' Update record.
                strSql = "UPDATE [PosOnSpecial] SET [ProductCode] = @ProductCode, [DateStart] = @DateStart, [DateEnd] = @DateEnd, [PriceIncTax] = @PriceIncTax, [Enabled] = @Enabled, [IsDeleted] = @IsDeleted WHERE [ID] = @ID"
                ' The caller owns scConnection: it must already be open and is left open. If it
                ' has a pending local transaction, this command runs without it and SqlClient
                ' throws, so use the overload that takes stTransaction instead.
                Using scCmd As New SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    scCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                    If dtDateStart Is Nothing Then
                        scCmd.Parameters.Add("@DateStart", SqlDbType.Date).Value = DBNull.Value
                    Else
                        scCmd.Parameters.Add("@DateStart", SqlDbType.Date).Value = dtDateStart
                    End If
                    If dtDateEnd Is Nothing Then
                        scCmd.Parameters.Add("@DateEnd", SqlDbType.Date).Value = DBNull.Value
                    Else
                        scCmd.Parameters.Add("@DateEnd", SqlDbType.Date).Value = dtDateEnd
                    End If
                    scCmd.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = decPriceIncTax
                    scCmd.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                    scCmd.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = blnIsDeleted
                    scCmd.ExecuteNonQuery()
                End Using
            Catch exThread As Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Update: Error updating record in table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update a record.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosOnSpecial)
        Using TraceObject As New TraceObject
            Try
                Dim strSql As String

                ' Update record.
                strSql = "UPDATE [PosOnSpecial] SET [ProductCode] = @ProductCode, [DateStart] = @DateStart, [DateEnd] = @DateEnd, [PriceIncTax] = @PriceIncTax, [Enabled] = @Enabled, [IsDeleted] = @IsDeleted WHERE [ID] = @ID"
                Using scCmd As New SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                    scCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                    scCmd.Parameters.Add("@DateStart", SqlDbType.Date).Value = drRow(FieldNameDateStart)
                    scCmd.Parameters.Add("@DateEnd", SqlDbType.Date).Value = drRow(FieldNameDateEnd)
                    scCmd.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = drRow(FieldNamePriceIncTax)
                    scCmd.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                    scCmd.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = drRow(FieldNameIsDeleted)
                    scCmd.ExecuteNonQuery()
                End Using
            Catch exThread As Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Update: Error updating record in table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update a record.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        Using TraceObject As New TraceObject
            Dim strSql As String
            Dim colSql As New List(Of String)
            Try

                ' Generate SQL.
                For Each spParam As SqlParameter In aspParams
                    ' Same rule as the overload that opens its own connection: names need a
                    ' leading "@" and the rest of the name is taken as the column.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    colSql.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam
                strSql = "UPDATE [PosOnSpecial] SET " & String.Join(", ", colSql.ToArray) & " WHERE [ID] = @ID"

                ' Update record.
                Using scCmd As New SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    scCmd.Parameters.AddRange(aspParams)
                    scCmd.ExecuteNonQuery()
                End Using
            Catch exThread As Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Update: Error updating record in table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update a record.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer, ByVal strProductCode As String, ByVal dtDateStart As Date?, ByVal dtDateEnd As Date?, ByVal decPriceIncTax As Decimal, ByVal blnEnabled As Boolean, ByVal blnIsDeleted As Boolean)
        Using TraceObject As New TraceObject
            Try
                Dim strSql As String

                ' Update record.
                strSql = "UPDATE [PosOnSpecial] SET [ProductCode] = @ProductCode, [DateStart] = @DateStart, [DateEnd] = @DateEnd, [PriceIncTax] = @PriceIncTax, [Enabled] = @Enabled, [IsDeleted] = @IsDeleted WHERE [ID] = @ID"
                ' stTransaction must belong to scConnection. Committing or rolling back is left to
                ' the caller.
                Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    scCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = strProductCode
                    If dtDateStart Is Nothing Then
                        scCmd.Parameters.Add("@DateStart", SqlDbType.Date).Value = DBNull.Value
                    Else
                        scCmd.Parameters.Add("@DateStart", SqlDbType.Date).Value = dtDateStart
                    End If
                    If dtDateEnd Is Nothing Then
                        scCmd.Parameters.Add("@DateEnd", SqlDbType.Date).Value = DBNull.Value
                    Else
                        scCmd.Parameters.Add("@DateEnd", SqlDbType.Date).Value = dtDateEnd
                    End If
                    scCmd.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = decPriceIncTax
                    scCmd.Parameters.Add("@Enabled", SqlDbType.Bit).Value = blnEnabled
                    scCmd.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = blnIsDeleted
                    scCmd.ExecuteNonQuery()
                End Using
            Catch exThread As Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Update: Error updating record in table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update a record.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosOnSpecial)
        Using TraceObject As New TraceObject
            Try
                Dim strSql As String

                ' Update record.
                strSql = "UPDATE [PosOnSpecial] SET [ProductCode] = @ProductCode, [DateStart] = @DateStart, [DateEnd] = @DateEnd, [PriceIncTax] = @PriceIncTax, [Enabled] = @Enabled, [IsDeleted] = @IsDeleted WHERE [ID] = @ID"
                Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.Add("@ID", SqlDbType.Int).Value = drRow(FieldNameID)
                    scCmd.Parameters.Add("@ProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductCode)
                    scCmd.Parameters.Add("@DateStart", SqlDbType.Date).Value = drRow(FieldNameDateStart)
                    scCmd.Parameters.Add("@DateEnd", SqlDbType.Date).Value = drRow(FieldNameDateEnd)
                    scCmd.Parameters.Add("@PriceIncTax", SqlDbType.Decimal).Value = drRow(FieldNamePriceIncTax)
                    scCmd.Parameters.Add("@Enabled", SqlDbType.Bit).Value = drRow(FieldNameEnabled)
                    scCmd.Parameters.Add("@IsDeleted", SqlDbType.Bit).Value = drRow(FieldNameIsDeleted)
                    scCmd.ExecuteNonQuery()
                End Using
            Catch exThread As Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Update: Error updating record in table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Update a record.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        Using TraceObject As New TraceObject
            Dim strSql As String
            Dim colSql As New List(Of String)
            Try

                ' Generate SQL.
                For Each spParam As SqlParameter In aspParams
                    ' Same naming rule as above. An empty parameter list gives an empty SET list,
                    ' which fails at the server.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    colSql.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam
                strSql = "UPDATE [PosOnSpecial] SET " & String.Join(", ", colSql.ToArray) & " WHERE [ID] = @ID"

                ' Update record.
                Using scCmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    scCmd.Parameters.AddRange(aspParams)
                    scCmd.ExecuteNonQuery()
                End Using
            Catch exThread As Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.Update: Error updating record in table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a data row object with the first record returned by the select statement.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosOnSpecial
        Using TraceObject As New TraceObject
            Dim drRow As clsDrPosOnSpecial = Nothing
            Try

                ' Fill the data table.
                Dim strSql As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCmd As New SqlCommand(strSql, scConnection)
                        scCmd.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(scCmd)
                            Using dtDataTable As New clsDtPosOnSpecial
                                ' The connection is already open, so Fill leaves it open; it is
                                ' closed below.
                                daAdapter.Fill(dtDataTable)
                                ' An empty table leaves drRow as Nothing, which callers must
                                ' handle.
                                If dtDataTable.Rows.Count > 0 Then
                                    ' The cast relies on clsDtPosOnSpecial creating its rows as
                                    ' clsDrPosOnSpecial.
                                    drRow = CType(dtDataTable.Rows(0), clsDrPosOnSpecial)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                TraceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataRow: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            ' Reached only when no exception was thrown; a failed read never returns Nothing
            ' silently.
            Return drRow
        End Using
    End Function

End Class
