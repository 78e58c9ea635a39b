' Writes loyalty card rows to the PosLoyaltyCards table with parameterized INSERT and UPDATE
' statements. The overloads come in three connection modes: some open and close their own
' connection from g_strConnectionString, some run on a caller-supplied connection that must
' already be open, and some also enlist the command in a caller's transaction. Values arrive
' either as typed arguments, where a Nothing issue date or customer id becomes DBNull, or from a
' clsDrPosLoyaltyCards row looked up through the column-name constants. Each method runs inside a
' modPerformance.TraceObject and reports failures to it. A ThreadAbortException is rethrown
' unchanged, and any other failure is rethrown as an ApplicationException naming the method and
' the table.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPosLoyaltyCards
    ''' <summary>
    ''' Each PosLoyaltyCards column has a name constant and a matching SqlDbType constant. The names
    ''' are the keys used to read values out of a clsDrPosLoyaltyCards row in the ManualKeys and
    ''' row-based Update methods. Renaming a column therefore means changing the constant and the
    ''' bracketed names in every SQL string below together.
    ''' </summary>
    Public Const FieldNameCardID As String = "CardID"
    Public Const FieldTypeCardID As SqlDbType = SqlDbType.UniqueIdentifier
    Public Const FieldNameCardNumber As String = "CardNumber"
    Public Const FieldTypeCardNumber As SqlDbType = SqlDbType.VarChar
    Public Const FieldNameCardActive As String = "CardActive"
    Public Const FieldTypeCardActive As SqlDbType = SqlDbType.Bit
    Public Const FieldNameCardBalance As String = "CardBalance"
    Public Const FieldTypeCardBalance As SqlDbType = SqlDbType.BigInt
    Public Const FieldNameCardCreatedDate As String = "CardCreatedDate"
    Public Const FieldTypeCardCreatedDate As SqlDbType = SqlDbType.DateTime
    Public Const FieldNameCardIssuedDate As String = "CardIssuedDate"
    ''' <summary>
    ''' CardIssuedDate and CustomerID are the two columns that the typed overloads let the caller
    ''' leave NULL, through their Date? and Integer? arguments.
    ''' </summary>
    Public Const FieldTypeCardIssuedDate As SqlDbType = SqlDbType.DateTime
    Public Const FieldNameCustomerID As String = "CustomerID"
    Public Const FieldTypeCustomerID As SqlDbType = SqlDbType.Int
    Public Const FieldNameNotes As String = "Notes"
    ''' <summary>
    ''' Notes is sent as NVarChar, so it carries Unicode text, while CardNumber is sent as
    ''' non-Unicode VarChar.
    ''' </summary>
    Public Const FieldTypeNotes As SqlDbType = SqlDbType.NVarChar

    'Insert methods

    Friend Shared Sub Insert(ByVal guidCardID As System.Guid, ByVal strCardNumber As String, ByVal blnCardActive As Boolean, ByVal lngCardBalance As Int64, ByVal dtCardCreatedDate As Date, ByVal dtCardIssuedDate As Date?, ByVal intCustomerID As Integer?, ByVal strNotes As String)
        ' This self-contained insert opens its own connection, runs one INSERT and closes the
        ' connection again, so it cannot join a transaction with other writes. The TraceObject's
        ' Using covers the whole call, so the object is disposed whether the insert succeeds or
        ' throws.
        Using objPerformance As New modPerformance.TraceObject
            Try
                ' Every @ placeholder in the VALUES list needs a parameter of the same name added
                ' below, or the server rejects the statement with an undeclared-variable error.
                Const cstrSqlInsert As String = "INSERT INTO [PosLoyaltyCards] ([CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]) VALUES (@CardID, @CardNumber, @CardActive, @CardBalance, @CardCreatedDate, @CardIssuedDate, @CustomerID, @Notes)"
                Using scDatabase As New SqlConnection(g_strConnectionString)
                    scDatabase.Open()
                    Using scCommand As New SqlCommand(cstrSqlInsert, scDatabase)
                        ' The command is allowed sixty seconds, twice the SqlCommand default of
                        ' thirty, before it is abandoned with a timeout exception.
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                        ' No size is given for the VarChar and NVarChar parameters, so SqlClient
                        ' sizes each one from the length of the value actually passed.
                        scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = strCardNumber
                        scCommand.Parameters.Add("@CardActive", SqlDbType.Bit).Value = blnCardActive
                        scCommand.Parameters.Add("@CardBalance", SqlDbType.BigInt).Value = lngCardBalance
                        scCommand.Parameters.Add("@CardCreatedDate", SqlDbType.DateTime).Value = dtCardCreatedDate
                        ' A Nothing nullable has to be sent as DBNull.Value for the column to be
                        ' stored as NULL. For example, dtCardIssuedDate = Nothing writes NULL,
                        ' while a real date is boxed and sent as that DateTime.
                        If dtCardIssuedDate Is Nothing Then
                            scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = dtCardIssuedDate
                        End If
                        If intCustomerID Is Nothing Then
                            scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                        End If
                        scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                        ' The affected-row count is discarded, so success here only means that the
                        ' server raised no error.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Close runs only on the success path; if ExecuteNonQuery throws, the
                    ' enclosing Using still closes and disposes the connection.
                    scDatabase.Close()
                End Using
            Catch objException As System.Threading.ThreadAbortException
                objPerformance.Exception(objException)
                Throw
            Catch objException As Exception
                ' Any other failure, from opening the connection to a row the server refuses, is
                ' reported to the trace object and rethrown wrapped. The original exception stays
                ' reachable as InnerException, and its message is appended to the new one.
                objPerformance.Exception(objException)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Insert: Error inserting record to table ""PosLoyaltyCards"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This runs the same INSERT as the typed overload, but every value, CardID included, is read
    ''' from drRow by the column-name constants, so the key comes from the row rather than from this
    ''' method.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosLoyaltyCards)
        Using objPerformance As New modPerformance.TraceObject
            Try
                Const cstrSqlInsert As String = "INSERT INTO [PosLoyaltyCards] ([CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]) VALUES (@CardID, @CardNumber, @CardActive, @CardBalance, @CardCreatedDate, @CardIssuedDate, @CustomerID, @Notes)"
                Using scDatabase As New SqlConnection(g_strConnectionString)
                    scDatabase.Open()
                    Using scCommand As New SqlCommand(cstrSqlInsert, scDatabase)
                        scCommand.CommandTimeout = 60
                        ' No Nothing-to-DBNull step is applied here, unlike the typed overloads;
                        ' whatever the row returns for each column name is sent as the parameter
                        ' value unchanged.
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardID)
                        scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardNumber)
                        scCommand.Parameters.Add("@CardActive", SqlDbType.Bit).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardActive)
                        scCommand.Parameters.Add("@CardBalance", SqlDbType.BigInt).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardBalance)
                        scCommand.Parameters.Add("@CardCreatedDate", SqlDbType.DateTime).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardCreatedDate)
                        scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardIssuedDate)
                        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow(clsDbPosLoyaltyCards.FieldNameCustomerID)
                        scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow(clsDbPosLoyaltyCards.FieldNameNotes)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scDatabase.Close()
                End Using
            Catch objException As System.Threading.ThreadAbortException
                objPerformance.Exception(objException)
                Throw
            Catch objException As Exception
                objPerformance.Exception(objException)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Insert: Error inserting record to table ""PosLoyaltyCards"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The connection belongs to the caller: it is neither opened nor closed here, so it must
    ''' already be open, and it stays open for further commands afterwards. No transaction is set on
    ''' the command, so if the caller has begun a local transaction on this connection, SqlClient
    ''' refuses to run it; use the transaction overload in that case.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidCardID As System.Guid, ByVal strCardNumber As String, ByVal blnCardActive As Boolean, ByVal lngCardBalance As Int64, ByVal dtCardCreatedDate As Date, ByVal dtCardIssuedDate As Date?, ByVal intCustomerID As Integer?, ByVal strNotes As String)
        Using objPerformance As New modPerformance.TraceObject
            Try
                Const cstrSqlInsert As String = "INSERT INTO [PosLoyaltyCards] ([CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]) VALUES (@CardID, @CardNumber, @CardActive, @CardBalance, @CardCreatedDate, @CardIssuedDate, @CustomerID, @Notes)"
                ' Only the command is disposed by this Using; the connection is left alone.
                Using scCommand As New SqlCommand(cstrSqlInsert, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                    scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = strCardNumber
                    scCommand.Parameters.Add("@CardActive", SqlDbType.Bit).Value = blnCardActive
                    scCommand.Parameters.Add("@CardBalance", SqlDbType.BigInt).Value = lngCardBalance
                    scCommand.Parameters.Add("@CardCreatedDate", SqlDbType.DateTime).Value = dtCardCreatedDate
                    If dtCardIssuedDate Is Nothing Then
                        scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = dtCardIssuedDate
                    End If
                    If intCustomerID Is Nothing Then
                        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                    End If
                    scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                    ' On failure the caller's connection is still open, and closing it remains the
                    ' caller's job.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch objException As System.Threading.ThreadAbortException
                objPerformance.Exception(objException)
                Throw
            Catch objException As Exception
                objPerformance.Exception(objException)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Insert: Error inserting record to table ""PosLoyaltyCards"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This row-based insert combines the drRow lookup of InsertManualKeys with the caller-owned,
    ''' already open connection of the overload above.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosLoyaltyCards)
        Using objPerformance As New modPerformance.TraceObject
            Try
                Const cstrSqlInsert As String = "INSERT INTO [PosLoyaltyCards] ([CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]) VALUES (@CardID, @CardNumber, @CardActive, @CardBalance, @CardCreatedDate, @CardIssuedDate, @CustomerID, @Notes)"
                Using scCommand As New SqlCommand(cstrSqlInsert, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardID)
                    scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardNumber)
                    scCommand.Parameters.Add("@CardActive", SqlDbType.Bit).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardActive)
                    scCommand.Parameters.Add("@CardBalance", SqlDbType.BigInt).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardBalance)
                    scCommand.Parameters.Add("@CardCreatedDate", SqlDbType.DateTime).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardCreatedDate)
                    scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardIssuedDate)
                    scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow(clsDbPosLoyaltyCards.FieldNameCustomerID)
                    scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow(clsDbPosLoyaltyCards.FieldNameNotes)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch objException As System.Threading.ThreadAbortException
                objPerformance.Exception(objException)
                Throw
            Catch objException As Exception
                objPerformance.Exception(objException)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Insert: Error inserting record to table ""PosLoyaltyCards"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The command is bound to stTransaction, so the row becomes permanent only when the caller
    ''' commits, and a rollback removes it. stTransaction must belong to scConnection.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidCardID As System.Guid, ByVal strCardNumber As String, ByVal blnCardActive As Boolean, ByVal lngCardBalance As Int64, ByVal dtCardCreatedDate As Date, ByVal dtCardIssuedDate As Date?, ByVal intCustomerID As Integer?, ByVal strNotes As String)
        Using objPerformance As New modPerformance.TraceObject
            Try
                Const cstrSqlInsert As String = "INSERT INTO [PosLoyaltyCards] ([CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]) VALUES (@CardID, @CardNumber, @CardActive, @CardBalance, @CardCreatedDate, @CardIssuedDate, @CustomerID, @Notes)"
                ' Passing the transaction to the constructor is what enlists the command.
                ' SqlClient will not execute a command without it on a connection that has a
                ' pending local transaction.
                Using scCommand As New SqlCommand(cstrSqlInsert, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                    scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = strCardNumber
                    scCommand.Parameters.Add("@CardActive", SqlDbType.Bit).Value = blnCardActive
                    scCommand.Parameters.Add("@CardBalance", SqlDbType.BigInt).Value = lngCardBalance
                    scCommand.Parameters.Add("@CardCreatedDate", SqlDbType.DateTime).Value = dtCardCreatedDate
                    If dtCardIssuedDate Is Nothing Then
                        scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = dtCardIssuedDate
                    End If
                    If intCustomerID Is Nothing Then
                        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                    End If
                    scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                    scCommand.ExecuteNonQuery()
                End Using
            Catch objException As System.Threading.ThreadAbortException
                objPerformance.Exception(objException)
                Throw
            Catch objException As Exception
                ' Reporting and wrapping the exception does not roll back stTransaction; whether
                ' to roll back or carry on is left to the caller.
                objPerformance.Exception(objException)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Insert: Error inserting record to table ""PosLoyaltyCards"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This is the row-based counterpart of the transaction overload above: values come from drRow
    ''' by column name, and the insert commits or rolls back with stTransaction.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosLoyaltyCards)
        Using objPerformance As New modPerformance.TraceObject
            Try
                Const cstrSqlInsert As String = "INSERT INTO [PosLoyaltyCards] ([CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]) VALUES (@CardID, @CardNumber, @CardActive, @CardBalance, @CardCreatedDate, @CardIssuedDate, @CustomerID, @Notes)"
                Using scCommand As New SqlCommand(cstrSqlInsert, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardID)
                    scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardNumber)
                    scCommand.Parameters.Add("@CardActive", SqlDbType.Bit).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardActive)
                    scCommand.Parameters.Add("@CardBalance", SqlDbType.BigInt).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardBalance)
                    scCommand.Parameters.Add("@CardCreatedDate", SqlDbType.DateTime).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardCreatedDate)
                    scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardIssuedDate)
                    scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow(clsDbPosLoyaltyCards.FieldNameCustomerID)
                    scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow(clsDbPosLoyaltyCards.FieldNameNotes)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch objException As System.Threading.ThreadAbortException
                objPerformance.Exception(objException)
                Throw
            Catch objException As Exception
                objPerformance.Exception(objException)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Insert: Error inserting record to table ""PosLoyaltyCards"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    'Update methods

    Friend Shared Sub Update(ByVal guidCardID As System.Guid, ByVal strCardNumber As String, ByVal blnCardActive As Boolean, ByVal lngCardBalance As Int64, ByVal dtCardCreatedDate As Date, ByVal dtCardIssuedDate As Date?, ByVal intCustomerID As Integer?, ByVal strNotes As String)
        ' This overload rewrites every non-key column of the card whose CardID matches, on its own
        ' connection. CardID appears only in the WHERE clause and is never changed. An unmatched
        ' CardID updates zero rows without any error, because the count from ExecuteNonQuery is
        ' ignored.
        Using objPerformance As New modPerformance.TraceObject
            Try
                ' Columns are overwritten, not merged. Passing Nothing for dtCardIssuedDate or
                ' intCustomerID clears that column to NULL rather than keeping the stored value.
                Const cstrSqlUpdate As String = "UPDATE [PosLoyaltyCards] SET [CardNumber] = @CardNumber, [CardActive] = @CardActive, [CardBalance] = @CardBalance, [CardCreatedDate] = @CardCreatedDate, [CardIssuedDate] = @CardIssuedDate, [CustomerID] = @CustomerID, [Notes] = @Notes WHERE [CardID] = @CardID"
                Using scDatabase As New SqlConnection(g_strConnectionString)
                    scDatabase.Open()
                    Using scCommand As New SqlCommand(cstrSqlUpdate, scDatabase)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                        scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = strCardNumber
                        scCommand.Parameters.Add("@CardActive", SqlDbType.Bit).Value = blnCardActive
                        scCommand.Parameters.Add("@CardBalance", SqlDbType.BigInt).Value = lngCardBalance
                        scCommand.Parameters.Add("@CardCreatedDate", SqlDbType.DateTime).Value = dtCardCreatedDate
                        If dtCardIssuedDate Is Nothing Then
                            scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = dtCardIssuedDate
                        End If
                        If intCustomerID Is Nothing Then
                            scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                        End If
                        scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                        scCommand.ExecuteNonQuery()
                    End Using
                    scDatabase.Close()
                End Using
            Catch objException As System.Threading.ThreadAbortException
                objPerformance.Exception(objException)
                Throw
            Catch objException As Exception
                objPerformance.Exception(objException)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Update: Error updating record in table ""PosLoyaltyCards"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This full-row update is driven by drRow: the row's CardID selects the record, and its other
    ''' column values replace the stored ones.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPosLoyaltyCards)
        Using objPerformance As New modPerformance.TraceObject
            Try
                Const cstrSqlUpdate As String = "UPDATE [PosLoyaltyCards] SET [CardNumber] = @CardNumber, [CardActive] = @CardActive, [CardBalance] = @CardBalance, [CardCreatedDate] = @CardCreatedDate, [CardIssuedDate] = @CardIssuedDate, [CustomerID] = @CustomerID, [Notes] = @Notes WHERE [CardID] = @CardID"
                Using scDatabase As New SqlConnection(g_strConnectionString)
                    scDatabase.Open()
                    Using scCommand As New SqlCommand(cstrSqlUpdate, scDatabase)
                        scCommand.CommandTimeout = 60
                        ' The key is read from the row like any other field, so the row must carry
                        ' the CardID of the record being updated.
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardID)
                        scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardNumber)
                        scCommand.Parameters.Add("@CardActive", SqlDbType.Bit).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardActive)
                        scCommand.Parameters.Add("@CardBalance", SqlDbType.BigInt).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardBalance)
                        scCommand.Parameters.Add("@CardCreatedDate", SqlDbType.DateTime).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardCreatedDate)
                        ' CardIssuedDate and CustomerID take whatever the row holds, so a DBNull
                        ' there clears the stored value.
                        scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = drRow(clsDbPosLoyaltyCards.FieldNameCardIssuedDate)
                        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow(clsDbPosLoyaltyCards.FieldNameCustomerID)
                        scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow(clsDbPosLoyaltyCards.FieldNameNotes)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scDatabase.Close()
                End Using
            Catch objException As System.Threading.ThreadAbortException
                objPerformance.Exception(objException)
                Throw
            Catch objException As Exception
                objPerformance.Exception(objException)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Update: Error updating record in table ""PosLoyaltyCards"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This partial update sets only the columns named by the given parameters. A caller can change
    ''' CardBalance alone, for example, without resending the other fields.
    ''' </summary>
    Friend Shared Sub Update(ByVal guidCardID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)
        Using objPerformance As New modPerformance.TraceObject
            Dim strSqlUpdate As String
            Dim lstUpdates As New List(Of String)
            Try
                ' Each parameter name doubles as the column name once the '@' is stripped. For
                ' example, @CardBalance and @CardActive build "UPDATE [PosLoyaltyCards] SET
                ' [CardBalance] = @CardBalance, [CardActive] = @CardActive WHERE [CardID] =
                ' @CardID".
                For Each spParam As SqlParameter In aspParams
                    ' The name check throws inside the Try, so the error reaches the general Catch
                    ' and comes back wrapped as the Update ApplicationException. No connection has
                    ' been opened at that point.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Column names are built from caller-supplied parameter names and placed in
                    ' brackets in the SQL text. They must therefore match real columns exactly,
                    ' such as the FieldName constants.
                    lstUpdates.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the SET list is empty, the statement is not valid SQL, and
                ' the server's error comes back wrapped. @CardID is added by this method, so a
                ' caller parameter with that name would be declared twice and also fail.
                strSqlUpdate = "UPDATE [PosLoyaltyCards] SET " & String.Join(", ", lstUpdates.ToArray) & " WHERE [CardID] = @CardID"
                Using scDatabase As New SqlConnection(g_strConnectionString)
                    scDatabase.Open()
                    Using scCommand As New SqlCommand(strSqlUpdate, scDatabase)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                        ' AddRange attaches the caller's own SqlParameter objects. A parameter
                        ' already held by another command's collection is rejected with an
                        ' ArgumentException, which also surfaces wrapped.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scDatabase.Close()
                End Using
            Catch objException As System.Threading.ThreadAbortException
                objPerformance.Exception(objException)
                Throw
            Catch objException As Exception
                objPerformance.Exception(objException)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Update: Error updating record in table ""PosLoyaltyCards"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' This overload does the same all-columns update as the first one, but on a caller-supplied
    ''' connection that must already be open and is left open. No transaction is set on the command,
    ''' so it cannot run on a connection that has a pending local transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidCardID As System.Guid, ByVal strCardNumber As String, ByVal blnCardActive As Boolean, ByVal lngCardBalance As Int64, ByVal dtCardCreatedDate As Date, ByVal dtCardIssuedDate As Date?, ByVal intCustomerID As Integer?, ByVal strNotes As String)
        Using objPerformance As New modPerformance.TraceObject
            Try
                Const cstrSqlUpdate As String = "UPDATE [PosLoyaltyCards] SET [CardNumber] = @CardNumber, [CardActive] = @CardActive, [CardBalance] = @CardBalance, [CardCreatedDate] = @CardCreatedDate, [CardIssuedDate] = @CardIssuedDate, [CustomerID] = @CustomerID, [Notes] = @Notes WHERE [CardID] = @CardID"
                Using scCommand As New SqlCommand(cstrSqlUpdate, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                    scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = strCardNumber
                    scCommand.Parameters.Add("@CardActive", SqlDbType.Bit).Value = blnCardActive
                    scCommand.Parameters.Add("@CardBalance", SqlDbType.BigInt).Value = lngCardBalance
                    scCommand.Parameters.Add("@CardCreatedDate", SqlDbType.DateTime).Value = dtCardCreatedDate
                    If dtCardIssuedDate Is Nothing Then
                        scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = dtCardIssuedDate
                    End If
                    If intCustomerID Is Nothing Then
                        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                    End If
                    scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                    ' As with the other updates, the affected-row count is dropped, so a CardID
                    ' that matches no row passes silently.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch objException As System.Threading.ThreadAbortException
                objPerformance.Exception(objException)
                Throw
            Catch objException As Exception
                objPerformance.Exception(objException)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Update: Error updating record in table ""PosLoyaltyCards"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

End Class
