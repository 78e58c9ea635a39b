' Writes one PosPriceBreak row, matched by PriceBreakID, through eight Update overloads that
' differ in two ways: where the values come from (typed arguments, a clsDrPosPriceBreak row, or
' SqlParameters naming only the columns to change) and who owns the connection (a new one from
' g_strConnectionString, a caller's open connection, or a caller's connection plus transaction).
' Each overload runs inside a modPerformance.TraceObject and logs any failure to it. It rethrows
' ThreadAbortException unchanged and wraps everything else in an ApplicationException. No overload
' checks how many rows changed, so an unknown PriceBreakID passes silently.
Partial Public NotInheritable Class clsDbPosPriceBreak

    ''' <summary>
    ''' Overwrites all eleven non-key columns of the row whose PriceBreakID equals guidPriceBreakID,
    ''' using a connection it opens and disposes itself. Because every column is set, passing
    ''' Nothing for an optional value clears that column to NULL rather than leaving it unchanged.
    ''' For example, intShelfSize = Nothing stores NULL in ShelfSize; the ParamArray overload
    ''' changes only the columns it is given.
    ''' </summary>
    Friend Shared Sub Update(guidPriceBreakID As Guid, strName As String, intCategoryID As Integer?, intTypeID As Integer?, intLocationID As Integer?, strGrade As String, strPackage As String, intShelfSize As Integer?, dtStartDate As Date?, dtEndDate As Date?, strAvailableDays As String, blnActive As Boolean)
        Using objLogEntry As New modPerformance.TraceObject
            Try
                ' The statement text is fixed and every value travels as a parameter. The WHERE
                ' clause matches on the key alone, so every row with that PriceBreakID is updated,
                ' and zero matches is not an error.
                Dim strSQL As String = _
                    "UPDATE [PosPriceBreak]" & _
                        " SET" & _
                            " [Name] = @Name," & _
                            " [CategoryID] = @CategoryID," & _
                            " [TypeID] = @TypeID," & _
                            " [LocationID] = @LocationID," & _
                            " [Grade] = @Grade," & _
                            " [Package] = @Package," & _
                            " [ShelfSize] = @ShelfSize," & _
                            " [StartDate] = @StartDate," & _
                            " [EndDate] = @EndDate," & _
                            " [AvailableDays] = @AvailableDays," & _
                            " [Active] = @Active" & _
                        " WHERE [PriceBreakID] = @PriceBreakID"

                ' The connection belongs to this call: it is opened here and disposed by the Using
                ' block even when the command throws.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        ' Sixty seconds, double the SqlClient default of 30, before the command is
                        ' abandoned with a timeout exception.
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
                        ' Name and AvailableDays are assigned without a Nothing check. SqlClient
                        ' treats a parameter whose Value is Nothing as not supplied, so the
                        ' command fails and the caller sees the wrapped ApplicationException.
                        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                        ' Each nullable or string input becomes DBNull.Value when it is Nothing,
                        ' because only DBNull makes SqlClient send SQL NULL. A present value is
                        ' boxed as its underlying Integer, String or Date.
                        If intCategoryID Is Nothing Then
                            scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = intCategoryID
                        End If
                        If intTypeID Is Nothing Then
                            scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = intTypeID
                        End If
                        If intLocationID Is Nothing Then
                            scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = intLocationID
                        End If
                        If strGrade Is Nothing Then
                            ' Grade, Package and AvailableDays are sent as non-Unicode VarChar,
                            ' while Name is NVarChar. Characters outside the server code page may
                            ' therefore not round-trip in these three columns.
                            scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = strGrade
                        End If
                        If strPackage Is Nothing Then
                            scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = strPackage
                        End If
                        If intShelfSize Is Nothing Then
                            scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = intShelfSize
                        End If
                        If dtStartDate Is Nothing Then
                            ' SqlDbType.DateTime has a narrower range than Date, so a value such
                            ' as Date.MinValue is rejected when the command runs rather than
                            ' stored.
                            scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = dtStartDate
                        End If
                        If dtEndDate Is Nothing Then
                            scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = dtEndDate
                        End If
                        scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = strAvailableDays
                        ' The Boolean is sent as bit 1 for True and 0 for False.
                        scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive
                        ' The affected-row count is discarded, so a PriceBreakID that matches
                        ' nothing completes without error.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' This is the explicit close on success; on an exception this line is skipped
                    ' and End Using still closes the connection.
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objLogEntry.Exception(exThread)
                Throw
            Catch ex As Exception
                objLogEntry.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.Update: Error updating record in table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same full-row statement as the first overload, but reads each value from drRow by
    ''' its field-name constant and assigns it directly. No Nothing-to-DBNull mapping happens here,
    ''' so the row must already hold DBNull.Value for a column meant to become NULL; a Nothing value
    ''' would leave that parameter unsupplied.
    ''' </summary>
    Friend Shared Sub Update(drRow As clsDrPosPriceBreak)
        Using objLogEntry As New modPerformance.TraceObject
            Try

                Dim strSQL As String = _
                    "UPDATE [PosPriceBreak]" & _
                        " SET" & _
                            " [Name] = @Name," & _
                            " [CategoryID] = @CategoryID," & _
                            " [TypeID] = @TypeID," & _
                            " [LocationID] = @LocationID," & _
                            " [Grade] = @Grade," & _
                            " [Package] = @Package," & _
                            " [ShelfSize] = @ShelfSize," & _
                            " [StartDate] = @StartDate," & _
                            " [EndDate] = @EndDate," & _
                            " [AvailableDays] = @AvailableDays," & _
                            " [Active] = @Active" & _
                        " WHERE [PriceBreakID] = @PriceBreakID"

                ' The connection is owned by this call, opened here and disposed at End Using.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key comes from the row itself, so drRow must already carry the
                        ' PriceBreakID of the record to overwrite.
                        scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakID)
                        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                        scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = drRow(FieldNameCategoryID)
                        scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = drRow(FieldNameTypeID)
                        scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = drRow(FieldNameLocationID)
                        scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = drRow(FieldNameGrade)
                        scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = drRow(FieldNamePackage)
                        scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = drRow(FieldNameShelfSize)
                        scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = drRow(FieldNameStartDate)
                        scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = drRow(FieldNameEndDate)
                        scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = drRow(FieldNameAvailableDays)
                        scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)
                        ' The row count is ignored here too.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objLogEntry.Exception(exThread)
                Throw
            Catch ex As Exception
                objLogEntry.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.Update: Error updating record in table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(guidPriceBreakID As Guid, ParamArray aspParams() As SqlClient.SqlParameter)
        Using objLogEntry As New modPerformance.TraceObject
            Dim strSQL As String
            Dim strUpdateStatements As New List(Of String)
            Try
                ' Builds one SET clause per parameter, in the order the parameters were passed.
                For Each spParam In aspParams
                    ' Names without a leading @ are rejected before any connection is opened. The
                    ' exception is raised inside the Try, so it reaches the caller wrapped by the
                    ' general handler, with this text after the standard prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' TrimStart removes every leading @, so @ShelfSize yields [ShelfSize] =
                    ' @ShelfSize. A name that is not a column of PosPriceBreak fails only when the
                    ' server runs the statement.
                    strUpdateStatements.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' The clauses are joined with commas. The key parameter is added separately below,
                ' so aspParams supplies only the SET values.
                strSQL = "UPDATE [PosPriceBreak] SET " & String.Join(", ", strUpdateStatements.ToArray) & " WHERE [PriceBreakID] = @PriceBreakID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' @PriceBreakID goes in ahead of the caller's parameters; SqlClient binds
                        ' by name, so position in the collection does not matter.
                        scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
                        ' AddRange attaches the caller's own SqlParameter objects to this
                        ' command's collection.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' The connection is closed here on success and disposed by End Using on
                    ' failure.
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objLogEntry.Exception(exThread)
                Throw
            Catch ex As Exception
                objLogEntry.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.Update: Error updating record in table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same full-row update as the first overload on the caller's scConnection, which this
    ''' method neither opens nor closes. The connection must already be open: ExecuteNonQuery on a
    ''' closed connection throws, and the caller sees that as the wrapped ApplicationException.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, guidPriceBreakID As Guid, strName As String, intCategoryID As Integer?, intTypeID As Integer?, intLocationID As Integer?, strGrade As String, strPackage As String, intShelfSize As Integer?, dtStartDate As Date?, dtEndDate As Date?, strAvailableDays As String, blnActive As Boolean)
        Using objLogEntry As New modPerformance.TraceObject
            Try
                Dim strSQL As String = _
                    "UPDATE [PosPriceBreak]" & _
                        " SET" & _
                            " [Name] = @Name," & _
                            " [CategoryID] = @CategoryID," & _
                            " [TypeID] = @TypeID," & _
                            " [LocationID] = @LocationID," & _
                            " [Grade] = @Grade," & _
                            " [Package] = @Package," & _
                            " [ShelfSize] = @ShelfSize," & _
                            " [StartDate] = @StartDate," & _
                            " [EndDate] = @EndDate," & _
                            " [AvailableDays] = @AvailableDays," & _
                            " [Active] = @Active" & _
                        " WHERE [PriceBreakID] = @PriceBreakID"

                ' Only the command is disposed here; scConnection stays open for the caller's next
                ' command.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
                    ' As in the first overload, Name and AvailableDays are not mapped to NULL.
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    ' Each optional value goes through the same choice between DBNull.Value and
                    ' the boxed value as in the first overload.
                    If intCategoryID Is Nothing Then
                        scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = intCategoryID
                    End If
                    If intTypeID Is Nothing Then
                        scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = intTypeID
                    End If
                    If intLocationID Is Nothing Then
                        scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = intLocationID
                    End If
                    If strGrade Is Nothing Then
                        scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = strGrade
                    End If
                    If strPackage Is Nothing Then
                        scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = strPackage
                    End If
                    If intShelfSize Is Nothing Then
                        scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = intShelfSize
                    End If
                    If dtStartDate Is Nothing Then
                        scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = dtStartDate
                    End If
                    If dtEndDate Is Nothing Then
                        scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = dtEndDate
                    End If
                    scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = strAvailableDays
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive
                    ' No transaction is attached to this command. SqlClient refuses to run a
                    ' command without its Transaction set while the connection has a pending local
                    ' transaction, so such callers use the transaction overloads.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objLogEntry.Exception(exThread)
                Throw
            Catch ex As Exception
                objLogEntry.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.Update: Error updating record in table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update on the caller's open connection. Values come from drRow without
    ''' conversion, as in the second overload, and the connection is left open afterwards.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, drRow As clsDrPosPriceBreak)
        Using objLogEntry As New modPerformance.TraceObject
            Try
                Dim strSQL As String = _
                    "UPDATE [PosPriceBreak]" & _
                        " SET" & _
                            " [Name] = @Name," & _
                            " [CategoryID] = @CategoryID," & _
                            " [TypeID] = @TypeID," & _
                            " [LocationID] = @LocationID," & _
                            " [Grade] = @Grade," & _
                            " [Package] = @Package," & _
                            " [ShelfSize] = @ShelfSize," & _
                            " [StartDate] = @StartDate," & _
                            " [EndDate] = @EndDate," & _
                            " [AvailableDays] = @AvailableDays," & _
                            " [Active] = @Active" & _
                        " WHERE [PriceBreakID] = @PriceBreakID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The key is read from the row like every other value.
                    scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakID)
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                    scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = drRow(FieldNameCategoryID)
                    scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = drRow(FieldNameTypeID)
                    scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = drRow(FieldNameLocationID)
                    scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = drRow(FieldNameGrade)
                    scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = drRow(FieldNamePackage)
                    scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = drRow(FieldNameShelfSize)
                    scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = drRow(FieldNameStartDate)
                    scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = drRow(FieldNameEndDate)
                    scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = drRow(FieldNameAvailableDays)
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)
                    ' Zero matching rows is not reported.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objLogEntry.Exception(exThread)
                Throw
            Catch ex As Exception
                objLogEntry.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.Update: Error updating record in table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial update on the caller's open connection. The SET list is built from aspParams the
    ''' same way as in the own-connection ParamArray overload, and nothing is opened or closed here.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, guidPriceBreakID As Guid, ParamArray aspParams() As SqlClient.SqlParameter)
        Using objLogEntry As New modPerformance.TraceObject
            Dim strSQL As String
            Dim strUpdateStatements As New List(Of String)
            Try
                For Each spParam In aspParams
                    ' Same @ prefix check; a rejection here is wrapped by the general Catch like
                    ' any other error.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    strUpdateStatements.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With @CategoryID and @ShelfSize as the parameters, this gives SET [CategoryID] =
                ' @CategoryID, [ShelfSize] = @ShelfSize followed by the key filter.
                strSQL = "UPDATE [PosPriceBreak] SET " & String.Join(", ", strUpdateStatements.ToArray) & " WHERE [PriceBreakID] = @PriceBreakID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
                    ' The caller's parameter objects join the collection after the key parameter.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objLogEntry.Exception(exThread)
                Throw
            Catch ex As Exception
                objLogEntry.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.Update: Error updating record in table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full-row update enlisted in stTransaction on scConnection. The transaction is passed to the
    ''' command constructor because SqlClient requires a command on a connection with a pending
    ''' local transaction to carry that transaction. The method neither commits nor rolls back, so
    ''' the change becomes permanent only when the caller commits.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, guidPriceBreakID As Guid, strName As String, intCategoryID As Integer?, intTypeID As Integer?, intLocationID As Integer?, strGrade As String, strPackage As String, intShelfSize As Integer?, dtStartDate As Date?, dtEndDate As Date?, strAvailableDays As String, blnActive As Boolean)
        Using objLogEntry As New modPerformance.TraceObject
            Try
                Dim strSQL As String = _
                    "UPDATE [PosPriceBreak]" & _
                        " SET" & _
                            " [Name] = @Name," & _
                            " [CategoryID] = @CategoryID," & _
                            " [TypeID] = @TypeID," & _
                            " [LocationID] = @LocationID," & _
                            " [Grade] = @Grade," & _
                            " [Package] = @Package," & _
                            " [ShelfSize] = @ShelfSize," & _
                            " [StartDate] = @StartDate," & _
                            " [EndDate] = @EndDate," & _
                            " [AvailableDays] = @AvailableDays," & _
                            " [Active] = @Active" & _
                        " WHERE [PriceBreakID] = @PriceBreakID"

                ' Passing stTransaction here sets the command's Transaction property, and it must
                ' be the transaction that belongs to scConnection.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
                    ' Name and AvailableDays again go in without a Nothing check.
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    ' Optional values map Nothing to DBNull.Value exactly as in the other
                    ' typed-argument overloads.
                    If intCategoryID Is Nothing Then
                        scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = intCategoryID
                    End If
                    If intTypeID Is Nothing Then
                        scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = intTypeID
                    End If
                    If intLocationID Is Nothing Then
                        scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = intLocationID
                    End If
                    If strGrade Is Nothing Then
                        scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = strGrade
                    End If
                    If strPackage Is Nothing Then
                        scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = strPackage
                    End If
                    If intShelfSize Is Nothing Then
                        scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = intShelfSize
                    End If
                    If dtStartDate Is Nothing Then
                        scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = dtStartDate
                    End If
                    If dtEndDate Is Nothing Then
                        scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = dtEndDate
                    End If
                    scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = strAvailableDays
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive
                    ' Until the caller commits, other sessions see this change only as far as
                    ' their isolation level allows, and a rollback by the caller undoes it.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                ' An abort is logged and rethrown as it is; the transaction is not touched here.
                objLogEntry.Exception(exThread)
                Throw
            Catch ex As Exception
                ' The error is wrapped like in the other overloads. This method does no rollback,
                ' so deciding what happens to stTransaction is left to the caller.
                objLogEntry.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreak.Update: Error updating record in table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update inside the caller's transaction. It combines the drRow value reading
    ''' of the second overload with the transaction handling of the previous one.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, drRow As clsDrPosPriceBreak)
        Using objLogEntry As New modPerformance.TraceObject
            Try
                Dim strSQL As String = _
                    "UPDATE [PosPriceBreak]" & _
                        " SET" & _
                            " [Name] = @Name," & _
                            " [CategoryID] = @CategoryID," & _
                            " [TypeID] = @TypeID," & _
                            " [LocationID] = @LocationID," & _
                            " [Grade] = @Grade," & _
                            " [Package] = @Package," & _
                            " [ShelfSize] = @ShelfSize," & _
                            " [StartDate] = @StartDate," & _
                            " [EndDate] = @EndDate," & _
                            " [AvailableDays] = @AvailableDays," & _
                            " [Active] = @Active" & _
                        " WHERE [PriceBreakID] = @PriceBreakID"

                ' The command is bound to the caller's connection and transaction, and this method
                ' neither closes the connection nor completes the transaction.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Key and values are read from drRow without conversion, so the row must hold
                    ' DBNull.Value for any column meant to become NULL.
                    scCommand.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakID)
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                    scCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = drRow(FieldNameCategoryID)
                    scCommand.Parameters.Add("@TypeID", SqlDbType.Int).Value = drRow(FieldNameTypeID)
                    scCommand.Parameters.Add("@LocationID", SqlDbType.Int).Value = drRow(FieldNameLocationID)
                    scCommand.Parameters.Add("@Grade", SqlDbType.VarChar).Value = drRow(FieldNameGrade)
                    scCommand.Parameters.Add("@Package", SqlDbType.VarChar).Value = drRow(FieldNamePackage)
                    scCommand.Parameters.Add("@ShelfSize", SqlDbType.Int).Value = drRow(FieldNameShelfSize)
                    scCommand.Parameters.Add("@StartDate", SqlDbType.DateTime).Value = drRow(FieldNameStartDate)
                    scCommand.Parameters.Add("@EndDate", SqlDbType.DateTime).Value = drRow(FieldNameEndDate)
                    scCommand.Parameters.Add("@AvailableDays", SqlDbType.VarChar).Value = drRow(FieldNameAvailableDays)
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)
                    ' The row count is ignored; a PriceBreakID that matches nothing leaves the
                    ' transaction without any change from this call.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                objLogEntry.Exception(exThread)
                Throw
            Catch ex As Exception
                objLogEntry.Exception(ex)
                ' The caller receives this ApplicationException and remains responsible for
                ' rolling back stTransaction.
                Throw New ApplicationException("clsDbPosPriceBreak.Update: Error updating record in table ""PosPriceBreak"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
