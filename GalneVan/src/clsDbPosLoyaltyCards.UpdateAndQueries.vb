' Reads and writes rows of the PosLoyaltyCards table through ADO.NET commands built as
' parameterised SQL text. The update overloads act on one card chosen by CardID. They either set
' every column, from a typed row or from explicit values, or set only the columns named by
' caller-supplied parameters. They run on a connection the caller has already opened, optionally
' inside the caller's transaction. The select functions open their own connection from
' g_strConnectionString, fill a new clsDtPosLoyaltyCards through a SqlDataAdapter, and return that
' table or its first row. Every method runs inside a TraceObject and passes any exception to it
' before rethrowing: thread aborts unchanged, anything else wrapped in an ApplicationException
' that keeps the original as InnerException.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosLoyaltyCards

#Region "Non-Transactional"

    ''' <summary>
    ''' Writes every non-key column of one card from drRow, matching on the row's CardID.
    ''' scConnection must already be open; this method neither opens nor closes it and sets no
    ''' transaction on the command, so SqlCommand rejects it when the connection has a pending local
    ''' transaction. The affected-row count from ExecuteNonQuery is discarded, so an unknown CardID
    ''' changes nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
     ByVal drRow As clsDrPosLoyaltyCards)

        ' The Using block ends only after any rethrow has left the Try, so the trace object is
        ' disposed on success and failure alike.
        Using objLogTrace As New TraceObject
            Try
                ' CardID appears only in the WHERE clause, so this statement never changes a
                ' card's key.
                Dim strSQL As String =
                 "UPDATE [PosLoyaltyCards] " &
                 "SET " &
                 "[CardNumber] = @CardNumber, " &
                 "[CardActive] = @CardActive, " &
                 "[CardBalance] = @CardBalance, " &
                 "[CardCreatedDate] = @CardCreatedDate, " &
                 "[CardIssuedDate] = @CardIssuedDate, " &
                 "[CustomerID] = @CustomerID, " &
                 "[Notes] = @Notes " &
                 "WHERE [CardID] = @CardID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Sixty seconds, twice the SqlCommand default of 30; a timeout surfaces as the
                    ' wrapped ApplicationException below.
                    scCommand.CommandTimeout = 60
                    ' Values are read from drRow through the class's field-name constants. A
                    ' DBNull in a nullable column such as CardIssuedDate or CustomerID passes
                    ' straight through as SQL NULL, so no HasValue mapping is needed here, unlike
                    ' the explicit-value overload.
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardID)
                    ' No Size is set on the VarChar and NVarChar parameters, so ADO.NET sizes each
                    ' one from the value supplied.
                    scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = drRow(FieldNameCardNumber)
                    scCommand.Parameters.Add("@CardActive", SqlDbType.Bit).Value = drRow(FieldNameCardActive)
                    scCommand.Parameters.Add("@CardBalance", SqlDbType.BigInt).Value = drRow(FieldNameCardBalance)
                    scCommand.Parameters.Add("@CardCreatedDate", SqlDbType.DateTime).Value = drRow(FieldNameCardCreatedDate)
                    scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = drRow(FieldNameCardIssuedDate)
                    scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow(FieldNameCustomerID)
                    scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow(FieldNameNotes)

                    scCommand.ExecuteNonQuery()
                End Using
            Catch exError As Threading.ThreadAbortException
                ' This catch must stay ahead of the general Exception catch, which would otherwise
                ' also take thread aborts and wrap them; here the abort is logged and rethrown
                ' with its original type.
                objLogTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objLogTrace.Exception(exError)
                ' The inner message is appended so the cause shows without unwrapping, and the
                ' original exception stays available as InnerException.
                Throw New ApplicationException("clsDbPosLoyaltyCards.Update: Error updating record in table ""PosLoyaltyCards"": " & exError.Message, exError)

            End Try
        End Using

    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
     ByVal guidCardID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)

        Using objLogTrace As New TraceObject
            Dim strSQL As String
            Dim lstrColumnNames As New List(Of String)

            Try
                For Each spParam As SqlParameter In aspParams
                    ' Checked before any SQL is built because each name serves both as the column
                    ' (after trimming) and as the placeholder, and a name without '@' cannot be a
                    ' placeholder.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        ' This throw happens inside the Try, so the general catch logs it and
                        ' wraps it in a second ApplicationException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Column names are concatenated into the SQL text while values stay
                    ' parameterised. Each name must therefore be a real column of PosLoyaltyCards:
                    ' the brackets do not validate it, and an unknown name fails on the server.
                    lstrColumnNames.Add("[" & spParam.ParameterName.TrimStart("@") & "] = " & spParam.ParameterName)
                Next

                strSQL =
                 "UPDATE [PosLoyaltyCards] " &
                 "SET " & String.Join(", ", lstrColumnNames.ToArray) & " " &
                 "WHERE [CardID] = @CardID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The key always comes from guidCardID, separately from aspParams.
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                    ' AddRange attaches the caller's own SqlParameter objects. A SqlParameter can
                    ' belong to only one parameter collection at a time, so the same objects
                    ' cannot go into another command while this one holds them.
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exError As Threading.ThreadAbortException
                objLogTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objLogTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Update: Error updating record in table ""PosLoyaltyCards"": " & exError.Message, exError)

            End Try
        End Using

    End Sub

#End Region

#Region "Transactional"

    ''' <summary>
    ''' Same full-column update as the row overload, but with values passed individually and the
    ''' command enlisted in stTransaction. stTransaction must belong to scConnection, which must be
    ''' open. The caller owns the transaction: this method neither commits nor rolls back, and on
    ''' failure it only rethrows, leaving any rollback to the caller.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
     ByVal stTransaction As SqlTransaction,
     ByVal guidCardID As System.Guid, ByVal strCardNumber As String, ByVal blnCardActive As Boolean, ByVal lngCardBalance As Long, ByVal dtCardCreatedDate As System.DateTime, ByVal dtCardIssuedDate As System.Nullable(Of System.DateTime), ByVal intCustomerID As System.Nullable(Of System.Int32), ByVal strNotes As String)

        Using objLogTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL =
                 "UPDATE [PosLoyaltyCards] " &
                 "SET " &
                 "[CardNumber] = @CardNumber, " &
                 "[CardActive] = @CardActive, " &
                 "[CardBalance] = @CardBalance, " &
                 "[CardCreatedDate] = @CardCreatedDate, " &
                 "[CardIssuedDate] = @CardIssuedDate, " &
                 "[CustomerID] = @CustomerID, " &
                 "[Notes] = @Notes " &
                 "WHERE [CardID] = @CardID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                    scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = strCardNumber
                    scCommand.Parameters.Add("@CardActive", SqlDbType.Bit).Value = blnCardActive
                    scCommand.Parameters.Add("@CardBalance", SqlDbType.BigInt).Value = lngCardBalance
                    scCommand.Parameters.Add("@CardCreatedDate", SqlDbType.DateTime).Value = dtCardCreatedDate
                    ' A nullable argument without a value must be sent as DBNull.Value to write
                    ' SQL NULL. For example dtCardIssuedDate = Nothing stores NULL in
                    ' CardIssuedDate, while a value is stored as given.
                    If dtCardIssuedDate.HasValue = False Then
                        scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = dtCardIssuedDate
                    End If
                    ' CustomerID follows the same Nothing-to-NULL rule as CardIssuedDate.
                    If intCustomerID.HasValue = False Then
                        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = intCustomerID
                    End If
                    scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes

                    scCommand.ExecuteNonQuery()
                End Using
            Catch exError As Threading.ThreadAbortException
                objLogTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objLogTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Update: Error updating record in table ""PosLoyaltyCards"": " & exError.Message, exError)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Transactional form of the row overload: the columns come from drRow and the command joins
    ''' stTransaction, whose commit or rollback stays with the caller.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
     ByVal stTransaction As SqlTransaction,
     ByVal drRow As clsDrPosLoyaltyCards)

        Using objLogTrace As New TraceObject
            Try
                Dim strSQL As String =
                 "UPDATE [PosLoyaltyCards] " &
                 "SET " &
                 "[CardNumber] = @CardNumber, " &
                 "[CardActive] = @CardActive, " &
                 "[CardBalance] = @CardBalance, " &
                 "[CardCreatedDate] = @CardCreatedDate, " &
                 "[CardIssuedDate] = @CardIssuedDate, " &
                 "[CustomerID] = @CustomerID, " &
                 "[Notes] = @Notes " &
                 "WHERE [CardID] = @CardID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The key is read from the row's current CardID value, so changing CardID in
                    ' drRow before the call targets a different record rather than renaming one.
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardID)
                    scCommand.Parameters.Add("@CardNumber", SqlDbType.VarChar).Value = drRow(FieldNameCardNumber)
                    scCommand.Parameters.Add("@CardActive", SqlDbType.Bit).Value = drRow(FieldNameCardActive)
                    scCommand.Parameters.Add("@CardBalance", SqlDbType.BigInt).Value = drRow(FieldNameCardBalance)
                    scCommand.Parameters.Add("@CardCreatedDate", SqlDbType.DateTime).Value = drRow(FieldNameCardCreatedDate)
                    scCommand.Parameters.Add("@CardIssuedDate", SqlDbType.DateTime).Value = drRow(FieldNameCardIssuedDate)
                    scCommand.Parameters.Add("@CustomerID", SqlDbType.Int).Value = drRow(FieldNameCustomerID)
                    scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow(FieldNameNotes)

                    scCommand.ExecuteNonQuery()
                End Using
            Catch exError As Threading.ThreadAbortException
                objLogTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objLogTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Update: Error updating record in table ""PosLoyaltyCards"": " & exError.Message, exError)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Transactional partial update: the SET list is built from aspParams exactly as in the
    ''' non-transactional overload, then run inside stTransaction so it commits or rolls back with
    ''' the caller's other statements.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
     ByVal stTransaction As SqlTransaction,
     ByVal guidCardID As System.Guid, ByVal ParamArray aspParams() As SqlParameter)

        Using objLogTrace As New TraceObject
            Dim strSQL As String
            Dim lstrColumnNames As New List(Of String)

            Try
                ' Every name is validated before the command exists, so a bad name throws before
                ' anything reaches the server and is then wrapped by the general catch.
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstrColumnNames.Add("[" & spParam.ParameterName.TrimStart("@") & "] = " & spParam.ParameterName)
                Next

                strSQL =
                 "UPDATE [PosLoyaltyCards] " &
                 "SET " & String.Join(", ", lstrColumnNames.ToArray) & " " &
                 "WHERE [CardID] = @CardID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exError As Threading.ThreadAbortException
                objLogTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objLogTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Update: Error updating record in table ""PosLoyaltyCards"": " & exError.Message, exError)

            End Try
        End Using

    End Sub

#End Region

#Region "Select"

    ''' <summary>
    ''' Returns the first row of an unfiltered SELECT with no ORDER BY, so the server decides which
    ''' card comes back; returns Nothing when the table is empty. The whole table is read into
    ''' memory to get that one row.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosLoyaltyCards

        Using objLogTrace As New TraceObject
            Dim drRow As clsDrPosLoyaltyCards = Nothing

            Try
                Dim strSQL As String =
                 "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " &
                 "FROM [PosLoyaltyCards]"

                ' Select methods own their connection: each opens a fresh one from
                ' g_strConnectionString, runs outside any caller's transaction, and closes it
                ' before returning.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' The row taken from this table is returned after the table's Using
                            ' ends. Disposing a DataTable does not remove its rows, so the row
                            ' stays readable by the caller.
                            Using dtTable As New clsDtPosLoyaltyCards
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    ' CType requires the table's rows to be clsDrPosLoyaltyCards;
                                    ' otherwise the InvalidCastException is wrapped like any other
                                    ' error.
                                    drRow = CType(dtTable.Rows(0), clsDrPosLoyaltyCards)
                                End If
                            End Using
                        End Using
                    End Using
                    ' Closed explicitly on success; on an exception path the Using still closes
                    ' the connection.
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                objLogTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objLogTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataRow: Error retrieving data from table ""PosLoyaltyCards"": " & exError.Message, exError)

            End Try

            Return drRow
        End Using

    End Function

    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyCards

        Using objLogTrace As New TraceObject
            Dim drRow As clsDrPosLoyaltyCards = Nothing

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstrWhere As New List(Of String)

                strSQL =
                 "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " &
                 "FROM [PosLoyaltyCards]"

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, not only the start as in the
                    ' update overloads. A parameter whose value is DBNull yields '= NULL', which
                    ' matches no rows under the default ANSI null handling.
                    lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If lstrWhere.Count > 0 Then
                    ' Join here is the Visual Basic Strings function: the array comes first, then
                    ' the separator.
                    strSQL &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPosLoyaltyCards
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drRow = CType(dtTable.Rows(0), clsDrPosLoyaltyCards)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                objLogTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objLogTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataRow: Error retrieving data from table ""PosLoyaltyCards"": " & exError.Message, exError)

            End Try

            Return drRow
        End Using

    End Function

    ''' <summary>
    ''' Like the equality overload, except that parameters holding a String use LIKE, so the caller
    ''' supplies any wildcards. For example '12%' matches card numbers beginning with 12, while a
    ''' string with no wildcard behaves much like equality. Non-string values, DBNull included, keep
    ''' '='. Returns the first matching row or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyCards

        Using objLogTrace As New TraceObject
            Dim drRow As clsDrPosLoyaltyCards = Nothing

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstrWhere As New List(Of String)

                strSQL =
                 "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " &
                 "FROM [PosLoyaltyCards]"

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test looks at the runtime type of Value, not the parameter's SqlDbType,
                    ' so a character-typed parameter whose value is not a String still gets '='.
                    If TypeOf spParam.Value Is String Then
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPosLoyaltyCards
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drRow = CType(dtTable.Rows(0), clsDrPosLoyaltyCards)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                objLogTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objLogTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataRow: Error retrieving data from table ""PosLoyaltyCards"": " & exError.Message, exError)

            End Try

            Return drRow
        End Using

    End Function

    ''' <summary>
    ''' Looks up one card by its key and returns Nothing when no row has this CardID.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal guidCardID As System.Guid) As clsDrPosLoyaltyCards

        Using objLogTrace As New TraceObject
            Dim drRow As clsDrPosLoyaltyCards = Nothing

            Try
                Dim strSQL As String =
                 "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " &
                 "FROM [PosLoyaltyCards] " &
                 "WHERE [CardID] = @CardID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers UniqueIdentifier from the Guid, the same type the
                        ' update overloads set explicitly.
                        scCommand.Parameters.AddWithValue("@CardID", guidCardID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPosLoyaltyCards
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drRow = CType(dtTable.Rows(0), clsDrPosLoyaltyCards)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                objLogTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objLogTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataRow: Error retrieving data from table ""PosLoyaltyCards"": " & exError.Message, exError)

            End Try

            Return drRow
        End Using

    End Function

    ''' <summary>
    ''' Returns every row in a new clsDtPosLoyaltyCards, which the caller then owns. When the query
    ''' succeeds but finds no rows, the result is an empty table rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosLoyaltyCards

        Using objLogTrace As New TraceObject
            Dim dtTable As clsDtPosLoyaltyCards

            Try
                Dim strSQL As String =
                 "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " &
                 "FROM [PosLoyaltyCards]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' The table is not in a Using because it is the return value and must
                            ' outlive the adapter and connection.
                            dtTable = New clsDtPosLoyaltyCards
                            sdaAdapter.Fill(dtTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                objLogTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objLogTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & exError.Message, exError)

            End Try

            Return dtTable
        End Using

    End Function

    ''' <summary>
    ''' strOrderBy is pasted into the SQL text, so it is first matched against a pattern that admits
    ''' only a comma-separated list of column references, each with optional ASC or DESC.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosLoyaltyCards

        Using objLogTrace As New TraceObject
            Dim dtTable As clsDtPosLoyaltyCards

            Try
                ' Each list item is one or more dot-separated names, each either word characters
                ' or a bracketed run of word characters and spaces, followed by an optional
                ' case-insensitive ASC or DESC. For example 'CardBalance DESC, [CardNumber]'
                ' passes, while an empty string, 'CardNumber;' or anything with quotes or
                ' parentheses fails. A Nothing argument makes IsMatch throw ArgumentNullException,
                ' which is wrapped like any other error. Names that pass are not checked against
                ' real columns.
                If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                Dim strSQL As String =
                 "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " &
                 "FROM [PosLoyaltyCards] " &
                 "ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dtTable = New clsDtPosLoyaltyCards
                            sdaAdapter.Fill(dtTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                objLogTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objLogTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & exError.Message, exError)

            End Try

            Return dtTable
        End Using

    End Function

    ''' <summary>
    ''' Returns all rows whose columns equal every parameter value, with the filter built as in the
    ''' filtered GetDataRow; with no parameters every row is returned. There is no ORDER BY, so row
    ''' order is not defined.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards

        Using objLogTrace As New TraceObject
            Dim dtTable As clsDtPosLoyaltyCards

            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstrWhere As New List(Of String)

                strSQL =
                 "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " &
                 "FROM [PosLoyaltyCards]"

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If lstrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Created before Fill, so a filter that matches nothing still returns
                            ' an empty table.
                            dtTable = New clsDtPosLoyaltyCards
                            sdaAdapter.Fill(dtTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exError As Threading.ThreadAbortException
                objLogTrace.Exception(exError)
                Throw

            Catch exError As Exception
                objLogTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & exError.Message, exError)

            End Try

            Return dtTable
        End Using

    End Function

#End Region

End Class
