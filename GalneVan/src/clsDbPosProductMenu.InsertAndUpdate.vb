' Writes rows of the PosProductMenu table to SQL Server using parameterized INSERT and UPDATE
' commands. The two Insert methods run on a connection and transaction the caller supplies, so the
' insert commits or rolls back with that transaction. The three Update overloads each open their
' own connection from g_strConnectionString, so their changes take effect outside any transaction
' the caller holds. One Insert and one Update take each column as an argument, another of each
' reads the columns from a clsDrPosProductMenu row, and the last Update sets only the columns
' named by the SqlParameters it receives. Every method logs a failure through a
' modPerformance.TraceObject and rethrows it as an ApplicationException that wraps the original
' exception.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbPosProductMenu

    '// Insert record in table
    Friend Shared Sub Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, _
                             guidProductMenuGuid As System.Guid, guidProductMenuParentGuid As System.Nullable(Of System.Guid), intProductMenuPage As Integer, intProductMenuXPos As Integer, intProductMenuYPos As Integer, intProductMenuWidth As Integer, intProductMenuHeight As Integer, strProductMenuText As String, abytProductMenuImage As Byte(), strProductMenuProductCode As String, strProductMenuFont As String, decProductMenuFontSize As System.Nullable(Of Decimal), intProductMenuFontStyle As System.Nullable(Of Integer), intProductMenuFontAlignment As System.Nullable(Of Integer), intProductMenuFontColor As System.Nullable(Of Integer), intProductMenuFontOutlineColor As System.Nullable(Of Integer), decProductMenuOutlineSize As System.Nullable(Of Decimal), intProductMenuBackgroundColor As System.Nullable(Of Integer))
        ' Inserts one row from individual column values on the caller's open connection, inside
        ' the caller's transaction. The trace object lives for the whole call, and each catch
        ' block reports to it before rethrowing.
        Using objTrace = New modPerformance.TraceObject()
            Try
                ' Each column name pairs with the parameter of the same name. SqlClient binds
                ' parameters by name, so the Add calls below may come in any order, but every
                ' parameter named here must be added exactly once.
                Dim strSQL As String = "INSERT INTO [PosProductMenu] ([ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]) VALUES (@ProductMenuGuid, @ProductMenuParentGuid, @ProductMenuPage, @ProductMenuXPos, @ProductMenuYPos, @ProductMenuWidth, @ProductMenuHeight, @ProductMenuText, @ProductMenuImage, @ProductMenuProductCode, @ProductMenuFont, @ProductMenuFontSize, @ProductMenuFontStyle, @ProductMenuFontAlignment, @ProductMenuFontColor, @ProductMenuFontOutlineColor, @ProductMenuOutlineSize, @ProductMenuBackgroundColor)"

                ' The transaction is passed to the command because SqlClient refuses to run a
                ' command on a connection with a pending local transaction unless the command
                ' carries that transaction. The connection must already be open, since this method
                ' never opens or closes it.
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Gives the statement 60 seconds before it times out, which allows for large
                    ' image values.
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuGuid
                    ' For a Nullable argument, Is Nothing is true when it has no value. Such a
                    ' value is sent as DBNull.Value because a parameter whose Value is Nothing
                    ' counts as not supplied, and the server then rejects the statement instead of
                    ' storing NULL.
                    If guidProductMenuParentGuid Is Nothing Then
                        scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuParentGuid
                    End If
                    scCommand.Parameters.Add("@ProductMenuPage", SqlDbType.Int).Value = intProductMenuPage
                    scCommand.Parameters.Add("@ProductMenuXPos", SqlDbType.Int).Value = intProductMenuXPos
                    scCommand.Parameters.Add("@ProductMenuYPos", SqlDbType.Int).Value = intProductMenuYPos
                    scCommand.Parameters.Add("@ProductMenuWidth", SqlDbType.Int).Value = intProductMenuWidth
                    scCommand.Parameters.Add("@ProductMenuHeight", SqlDbType.Int).Value = intProductMenuHeight
                    ' The text and product code strings are bound as they are, with no DBNull
                    ' mapping, so a Nothing here leaves the parameter unsupplied and the insert
                    ' fails with the wrapped exception.
                    scCommand.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar).Value = strProductMenuText
                    If abytProductMenuImage Is Nothing Then
                        ' A Nothing byte array becomes NULL in the column. Any other array, even
                        ' an empty one, is sent as binary data of that length.
                        scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = abytProductMenuImage
                    End If
                    scCommand.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar).Value = strProductMenuProductCode
                    If strProductMenuFont Is Nothing Then
                        scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = strProductMenuFont
                    End If
                    ' No precision or scale is set, so SqlClient infers them from the decimal
                    ' value it is given. For example, 12.5 goes as precision 3, scale 1, and the
                    ' column's own type then decides how the value is stored.
                    If decProductMenuFontSize Is Nothing Then
                        scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = decProductMenuFontSize
                    End If
                    If intProductMenuFontStyle Is Nothing Then
                        scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = intProductMenuFontStyle
                    End If
                    If intProductMenuFontAlignment Is Nothing Then
                        scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = intProductMenuFontAlignment
                    End If
                    If intProductMenuFontColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = intProductMenuFontColor
                    End If
                    If intProductMenuFontOutlineColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = intProductMenuFontOutlineColor
                    End If
                    If decProductMenuOutlineSize Is Nothing Then
                        scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = decProductMenuOutlineSize
                    End If
                    If intProductMenuBackgroundColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = intProductMenuBackgroundColor
                    End If

                    ' The affected row count is ignored, so the insert either succeeds or throws;
                    ' a key or constraint violation arrives as a SqlException and is wrapped
                    ' below.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' A thread abort is caught before the general handler so it is logged and rethrown
                ' unchanged rather than wrapped in an ApplicationException.
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Wraps every other failure with the table name and the original message prefixed,
                ' keeping the original exception as InnerException.
                Throw New ApplicationException("clsDbPosProductMenu.Insert: Error inserting record to table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '// Insert record in table
    Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDrPosProductMenu)
        ' Inserts a row whose key values, the product menu GUID among them, come from the
        ' clsDrPosProductMenu row rather than from arguments, again on the caller's connection and
        ' transaction.
        Using objTrace = New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [PosProductMenu] ([ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor]) VALUES (@ProductMenuGuid, @ProductMenuParentGuid, @ProductMenuPage, @ProductMenuXPos, @ProductMenuYPos, @ProductMenuWidth, @ProductMenuHeight, @ProductMenuText, @ProductMenuImage, @ProductMenuProductCode, @ProductMenuFont, @ProductMenuFontSize, @ProductMenuFontStyle, @ProductMenuFontAlignment, @ProductMenuFontColor, @ProductMenuFontOutlineColor, @ProductMenuOutlineSize, @ProductMenuBackgroundColor)"

                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Each value from the row is bound as its indexer returns it, with none of the
                    ' Nothing-to-DBNull mapping the column-value overload does. Whatever the row
                    ' holds for a column, including the key and parent GUID, goes to the server as
                    ' is.
                    scCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductMenuGuid)
                    scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductMenuParentGuid)
                    scCommand.Parameters.Add("@ProductMenuPage", SqlDbType.Int).Value = drRow(FieldNameProductMenuPage)
                    scCommand.Parameters.Add("@ProductMenuXPos", SqlDbType.Int).Value = drRow(FieldNameProductMenuXPos)
                    scCommand.Parameters.Add("@ProductMenuYPos", SqlDbType.Int).Value = drRow(FieldNameProductMenuYPos)
                    scCommand.Parameters.Add("@ProductMenuWidth", SqlDbType.Int).Value = drRow(FieldNameProductMenuWidth)
                    scCommand.Parameters.Add("@ProductMenuHeight", SqlDbType.Int).Value = drRow(FieldNameProductMenuHeight)
                    scCommand.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar).Value = drRow(FieldNameProductMenuText)
                    scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = drRow(FieldNameProductMenuImage)
                    scCommand.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductMenuProductCode)
                    scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = drRow(FieldNameProductMenuFont)
                    scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = drRow(FieldNameProductMenuFontSize)
                    scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontStyle)
                    scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontAlignment)
                    scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontColor)
                    scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontOutlineColor)
                    scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = drRow(FieldNameProductMenuOutlineSize)
                    scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = drRow(FieldNameProductMenuBackgroundColor)

                    ' Runs in the caller's transaction, so the new row is visible to other
                    ' connections only once that transaction commits.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Uses the same message text as Insert, so the message alone does not tell the two
                ' insert paths apart.
                Throw New ApplicationException("clsDbPosProductMenu.Insert: Error inserting record to table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '// Update record in table
    Friend Shared Sub Update(guidProductMenuGuid As System.Guid, guidProductMenuParentGuid As System.Nullable(Of System.Guid), intProductMenuPage As Integer, intProductMenuXPos As Integer, intProductMenuYPos As Integer, intProductMenuWidth As Integer, intProductMenuHeight As Integer, strProductMenuText As String, abytProductMenuImage As Byte(), strProductMenuProductCode As String, strProductMenuFont As String, decProductMenuFontSize As System.Nullable(Of Decimal), intProductMenuFontStyle As System.Nullable(Of Integer), intProductMenuFontAlignment As System.Nullable(Of Integer), intProductMenuFontColor As System.Nullable(Of Integer), intProductMenuFontOutlineColor As System.Nullable(Of Integer), decProductMenuOutlineSize As System.Nullable(Of Decimal), intProductMenuBackgroundColor As System.Nullable(Of Integer))
        ' Overwrites every non-key column of the row whose ProductMenuGuid matches, taking values
        ' as arguments. It opens its own connection without a transaction, so the change is
        ' committed on its own even when called while a transaction is open elsewhere.
        Using objTrace = New modPerformance.TraceObject()
            Try
                ' ProductMenuGuid appears only in the WHERE clause, so this statement can never
                ' change a row's key. Every other column is set, so a NULL argument clears that
                ' column rather than leaving it unchanged.
                Dim strSQL As String = "UPDATE [PosProductMenu] SET [ProductMenuParentGuid] = @ProductMenuParentGuid, [ProductMenuPage] = @ProductMenuPage, [ProductMenuXPos] = @ProductMenuXPos, [ProductMenuYPos] = @ProductMenuYPos, [ProductMenuWidth] = @ProductMenuWidth, [ProductMenuHeight] = @ProductMenuHeight, [ProductMenuText] = @ProductMenuText, [ProductMenuImage] = @ProductMenuImage, [ProductMenuProductCode] = @ProductMenuProductCode, [ProductMenuFont] = @ProductMenuFont, [ProductMenuFontSize] = @ProductMenuFontSize, [ProductMenuFontStyle] = @ProductMenuFontStyle, [ProductMenuFontAlignment] = @ProductMenuFontAlignment, [ProductMenuFontColor] = @ProductMenuFontColor, [ProductMenuFontOutlineColor] = @ProductMenuFontOutlineColor, [ProductMenuOutlineSize] = @ProductMenuOutlineSize, [ProductMenuBackgroundColor] = @ProductMenuBackgroundColor WHERE [ProductMenuGuid] = @ProductMenuGuid"

                ' Each call creates and opens a new connection from the shared connection string;
                ' with pooling enabled this reuses a pooled physical connection.
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The key parameter selects the row and is bound first, though binding by
                        ' name makes the order irrelevant.
                        scCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuGuid
                        If guidProductMenuParentGuid Is Nothing Then
                            scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            ' Assigning the Nullable boxes its underlying Guid, so the parameter
                            ' receives a plain Guid value.
                            scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuParentGuid
                        End If
                        scCommand.Parameters.Add("@ProductMenuPage", SqlDbType.Int).Value = intProductMenuPage
                        scCommand.Parameters.Add("@ProductMenuXPos", SqlDbType.Int).Value = intProductMenuXPos
                        scCommand.Parameters.Add("@ProductMenuYPos", SqlDbType.Int).Value = intProductMenuYPos
                        scCommand.Parameters.Add("@ProductMenuWidth", SqlDbType.Int).Value = intProductMenuWidth
                        scCommand.Parameters.Add("@ProductMenuHeight", SqlDbType.Int).Value = intProductMenuHeight
                        ' As in Insert, the text and product code go unmapped, so a Nothing
                        ' argument makes the server report a missing parameter.
                        scCommand.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar).Value = strProductMenuText
                        If abytProductMenuImage Is Nothing Then
                            scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = abytProductMenuImage
                        End If
                        scCommand.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar).Value = strProductMenuProductCode
                        If strProductMenuFont Is Nothing Then
                            scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = strProductMenuFont
                        End If
                        If decProductMenuFontSize Is Nothing Then
                            scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = decProductMenuFontSize
                        End If
                        If intProductMenuFontStyle Is Nothing Then
                            scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = intProductMenuFontStyle
                        End If
                        If intProductMenuFontAlignment Is Nothing Then
                            scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = intProductMenuFontAlignment
                        End If
                        If intProductMenuFontColor Is Nothing Then
                            scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = intProductMenuFontColor
                        End If
                        If intProductMenuFontOutlineColor Is Nothing Then
                            scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = intProductMenuFontOutlineColor
                        End If
                        If decProductMenuOutlineSize Is Nothing Then
                            scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = decProductMenuOutlineSize
                        End If
                        If intProductMenuBackgroundColor Is Nothing Then
                            scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = intProductMenuBackgroundColor
                        End If

                        ' The affected row count is discarded, so a GUID matching no row changes
                        ' nothing and raises no error.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Closes the connection explicitly on success. If ExecuteNonQuery throws, this
                    ' line is skipped and End Using disposes the connection, which also closes it.
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Wraps the failure the same way Insert does, naming Update and the table.
                Throw New ApplicationException("clsDbPosProductMenu.Update: Error updating record in table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '// Update record in table
    Friend Shared Sub Update(drRow As clsDrPosProductMenu)
        ' Overwrites every non-key column of the row identified by the row object's
        ' ProductMenuGuid, reading all values from that row and committing on a separate
        ' connection of its own.
        Using objTrace = New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "UPDATE [PosProductMenu] SET [ProductMenuParentGuid] = @ProductMenuParentGuid, [ProductMenuPage] = @ProductMenuPage, [ProductMenuXPos] = @ProductMenuXPos, [ProductMenuYPos] = @ProductMenuYPos, [ProductMenuWidth] = @ProductMenuWidth, [ProductMenuHeight] = @ProductMenuHeight, [ProductMenuText] = @ProductMenuText, [ProductMenuImage] = @ProductMenuImage, [ProductMenuProductCode] = @ProductMenuProductCode, [ProductMenuFont] = @ProductMenuFont, [ProductMenuFontSize] = @ProductMenuFontSize, [ProductMenuFontStyle] = @ProductMenuFontStyle, [ProductMenuFontAlignment] = @ProductMenuFontAlignment, [ProductMenuFontColor] = @ProductMenuFontColor, [ProductMenuFontOutlineColor] = @ProductMenuFontOutlineColor, [ProductMenuOutlineSize] = @ProductMenuOutlineSize, [ProductMenuBackgroundColor] = @ProductMenuBackgroundColor WHERE [ProductMenuGuid] = @ProductMenuGuid"

                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The row's GUID both selects the target row and is never written, so
                        ' changing it in the row object updates a different row instead of
                        ' re-keying one.
                        scCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductMenuGuid)
                        scCommand.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductMenuParentGuid)
                        scCommand.Parameters.Add("@ProductMenuPage", SqlDbType.Int).Value = drRow(FieldNameProductMenuPage)
                        scCommand.Parameters.Add("@ProductMenuXPos", SqlDbType.Int).Value = drRow(FieldNameProductMenuXPos)
                        scCommand.Parameters.Add("@ProductMenuYPos", SqlDbType.Int).Value = drRow(FieldNameProductMenuYPos)
                        scCommand.Parameters.Add("@ProductMenuWidth", SqlDbType.Int).Value = drRow(FieldNameProductMenuWidth)
                        scCommand.Parameters.Add("@ProductMenuHeight", SqlDbType.Int).Value = drRow(FieldNameProductMenuHeight)
                        scCommand.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar).Value = drRow(FieldNameProductMenuText)
                        ' The image is bound directly from the row, with no Nothing check, unlike
                        ' the column-value overload.
                        scCommand.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = drRow(FieldNameProductMenuImage)
                        scCommand.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductMenuProductCode)
                        scCommand.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = drRow(FieldNameProductMenuFont)
                        scCommand.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = drRow(FieldNameProductMenuFontSize)
                        scCommand.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontStyle)
                        scCommand.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontAlignment)
                        scCommand.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontColor)
                        scCommand.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontOutlineColor)
                        scCommand.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = drRow(FieldNameProductMenuOutlineSize)
                        scCommand.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = drRow(FieldNameProductMenuBackgroundColor)

                        ' As in the other Update, zero matching rows is not treated as an error.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Closing here returns the connection to the pool before the trace object is
                    ' disposed.
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosProductMenu.Update: Error updating record in table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '// Update record in table
    Friend Shared Sub Update(guidProductMenuGuid As Guid, ParamArray aspParams() As SqlParameter)
        ' Updates only the columns named by the given parameters for the row with the given GUID.
        ' Each parameter's name, without its leading '@', is taken as the column name, so a caller
        ' sets just the columns it needs and leaves the rest untouched.
        Using objTrace = New modPerformance.TraceObject()
            Dim strSQL As String
            ' Collects one "[Column] = @Column" assignment for each parameter, in the order the
            ' parameters were given.
            Dim strSQLFields As New List(Of String)
            Try

                For Each spParamater In aspParams
                    ' The '@' check throws inside the Try, so its message ends up prefixed again
                    ' by the general catch and wrapped a second time.
                    If Not spParamater.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamater.ParameterName)
                    End If

                    ' For a parameter named "@ProductMenuText", TrimStart removes the '@' and this
                    ' adds "[ProductMenuText] = @ProductMenuText". The name is copied into the SQL
                    ' text, so it must be an exact column name of PosProductMenu.
                    strSQLFields.Add("[" & spParamater.ParameterName.TrimStart("@"c) & "] = " & spParamater.ParameterName)
                Next
                ' With two parameters, @ProductMenuPage and @ProductMenuXPos, this yields "UPDATE
                ' [PosProductMenu] SET [ProductMenuPage] = @ProductMenuPage, [ProductMenuXPos] =
                ' @ProductMenuXPos WHERE [ProductMenuGuid] = @ProductMenuGuid". With no
                ' parameters, nothing follows SET, so the server rejects the statement and the
                ' error comes back wrapped.
                strSQL = "UPDATE [PosProductMenu] SET " & String.Join(", ", strSQLFields.ToArray) & " WHERE [ProductMenuGuid] = @ProductMenuGuid"

                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The key parameter is added here, so aspParams should not also contain
                        ' @ProductMenuGuid; a second parameter of that name would make the server
                        ' reject the batch.
                        scCommand.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuGuid
                        ' AddRange attaches the caller's SqlParameter objects to this command. A
                        ' SqlParameter can belong to only one parameter collection at a time, so
                        ' each call needs freshly built parameters.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Closes the connection once the single statement has run. On failure, End
                    ' Using closes it instead.
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Wraps any failure, including the missing '@' error thrown above, with the same
                ' Update message text the other overloads use.
                Throw New ApplicationException("clsDbPosProductMenu.Update: Error updating record in table ""PosProductMenu"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
