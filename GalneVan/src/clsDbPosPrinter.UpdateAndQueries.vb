' Reads and writes rows of the PosPrinter table through parameterized ADO.NET commands. The Update
' overloads run on a connection the caller supplies, sometimes inside the caller's transaction.
' They take values from a clsDrPosPrinter row, from typed arguments, or from a ParamArray of
' SqlParameters whose names become the SET columns. The GetDataRow, GetDataRowLike and
' GetDataTable functions each open their own connection from g_strConnectionString, fill a new
' clsDtPosPrinter through an SqlDataAdapter, and return either its first row or the whole table;
' GetDataTableSort accepts only ORDER BY text that IsValidOrderBy approves. Every method except
' IsValidOrderBy runs inside a TraceObject, reports exceptions to it, and rethrows anything other
' than a thread abort as an ApplicationException that names the procedure.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPrinter

    ''' <summary>
    ''' Writes all eight non-key columns of one printer row back to the table, matched on the row's
    ''' own PosPrinterID, using a connection the caller supplies. ExecuteNonQuery needs that
    ''' connection already open, and this method neither opens nor closes it. The affected-row count
    ''' is ignored, so an ID that matches no record completes without error.
    ''' </summary>
    Friend Shared Sub Update( _
            ByVal scConnection As SqlConnection, _
            ByVal drRow As clsDrPosPrinter _
            )
        Const THIS_PROC As String = "clsDbPosPrinter.Update"

        ' The Try sits inside the Using, so the TraceObject is still disposed after a catch block
        ' has reported the exception and rethrown it.
        Using clsTimer As New TraceObject()
            Try

                Const SQL As String = _
                    "UPDATE [PosPrinter] " & _
                    "SET [Name] = @Name, [ReceiptName] = @ReceiptName, [Device] = @Device, [PrinterType] = @PrinterType, [WidthChars] = @WidthChars, [FontSize] = @FontSize, [CutDots] = @CutDots, [Active] = @Active " & _
                    "WHERE [PosPrinterID] = @PosPrinterID"

                Using scCommand As New SqlClient.SqlCommand(SQL, scConnection)
                    ' Gives the statement 60 seconds before the client raises a timeout; that
                    ' timeout arrives as a SqlException and is wrapped by the general handler
                    ' below.
                    scCommand.CommandTimeout = 60

                    ' Each value is read from the row through its field-name constant and sent as
                    ' it is, so a DBNull.Value held in the row is written as SQL NULL.
                    scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosPrinterID)
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                    ' ReceiptName is bound as non-Unicode VarChar, while Name and Device are bound
                    ' as NVarChar.
                    scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
                    scCommand.Parameters.Add("@Device", SqlDbType.NVarChar).Value = drRow(FieldNameDevice)
                    scCommand.Parameters.Add("@PrinterType", SqlDbType.Int).Value = drRow(FieldNamePrinterType)
                    scCommand.Parameters.Add("@WidthChars", SqlDbType.Int).Value = drRow(FieldNameWidthChars)
                    scCommand.Parameters.Add("@FontSize", SqlDbType.Float).Value = drRow(FieldNameFontSize)
                    scCommand.Parameters.Add("@CutDots", SqlDbType.Int).Value = drRow(FieldNameCutDots)
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' The thread abort is caught first because the general Exception handler below
                ' would also match it; it is reported and rethrown unchanged rather than wrapped.
                clsTimer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTimer.Exception(ex)
                ' Any other exception is wrapped with the procedure and table name in the message.
                ' The original stays as InnerException, so a caller can still inspect, for
                ' example, a SqlException number.
                Throw New ApplicationException(THIS_PROC & ": Error updating record in table ""PosPrinter"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    Friend Shared Sub Update( _
            ByVal scConnection As SqlConnection, _
            ByVal guidPosPrinterID As Guid, _
            ByVal ParamArray aspParams() As SqlParameter _
            )
        Const THIS_PROC As String = "clsDbPosPrinter.Update"

        Using clsTimer As New TraceObject()

            Dim SQL As String
            Dim alColumns As New List(Of String)

            Try
                For Each spParam As SqlParameter In aspParams
                    ' The '@' check runs before any SQL is built, so a misnamed parameter fails
                    ' before the database is contacted; the handler below then wraps this message
                    ' as well.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' TrimStart removes only leading '@' characters, so "@Name" becomes the entry
                    ' "[Name] = @Name".
                    alColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                ' Parameters @Name and @Active produce "UPDATE [PosPrinter] SET [Name] = @Name,
                ' [Active] = @Active WHERE [PosPrinterID] = @PosPrinterID".
                SQL = "UPDATE [PosPrinter] SET " & String.Join(", ", alColumns.ToArray) & " " & _
                    "WHERE [PosPrinterID] = @PosPrinterID"

                Using scCommand As New SqlCommand(SQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' The key parameter's name is fixed by the WHERE text above, and it is added
                    ' ahead of the caller's parameters.
                    scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
                    ' AddRange attaches the caller's own SqlParameter objects to this command's
                    ' collection. ADO.NET does not let one parameter object sit in two collections
                    ' at once, so each array is built for one call.
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTimer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTimer.Exception(ex)
                Throw New ApplicationException(THIS_PROC & ": Error updating record in table ""PosPrinter"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Performs the same full-row update as the row-based overload, but takes its values from
    ''' individual arguments and enlists the command in stTransaction. ADO.NET requires every
    ''' command on a connection that has a pending local transaction to carry that transaction, so
    ''' stTransaction must belong to scConnection. Committing or rolling back is left to the caller.
    ''' </summary>
    Friend Shared Sub Update( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal guidPosPrinterID As Guid, _
            ByVal strName As String, _
            ByVal strReceiptName As String, _
            ByVal strDevice As String, _
            ByVal intPrinterType As Integer, _
            ByVal intWidthChars As Integer, _
            ByVal dblFontSize As Double, _
            ByVal intCutDots As Integer, _
            ByVal blnActive As Boolean _
            )
        Const THIS_PROC As String = "clsDbPosPrinter.Update"

        Using clsTimer As New TraceObject()
            Try

                Const SQL As String = _
                    "UPDATE [PosPrinter] " & _
                    "SET [Name] = @Name, [ReceiptName] = @ReceiptName, [Device] = @Device, [PrinterType] = @PrinterType, [WidthChars] = @WidthChars, [FontSize] = @FontSize, [CutDots] = @CutDots, [Active] = @Active " & _
                    "WHERE [PosPrinterID] = @PosPrinterID"

                Using scCommand As New SqlClient.SqlCommand(SQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The integer, double and boolean arguments are value types, so those five
                    ' columns always receive a concrete value from this overload.
                    scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
                    scCommand.Parameters.Add("@Device", SqlDbType.NVarChar).Value = strDevice
                    scCommand.Parameters.Add("@PrinterType", SqlDbType.Int).Value = intPrinterType
                    scCommand.Parameters.Add("@WidthChars", SqlDbType.Int).Value = intWidthChars
                    ' FontSize is bound as SQL float, which holds a .NET Double without narrowing.
                    scCommand.Parameters.Add("@FontSize", SqlDbType.Float).Value = dblFontSize
                    scCommand.Parameters.Add("@CutDots", SqlDbType.Int).Value = intCutDots
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTimer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTimer.Exception(ex)
                Throw New ApplicationException(THIS_PROC & ": Error updating record in table ""PosPrinter"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update run inside the caller's transaction. Commit or rollback, and the
    ''' connection's lifetime, stay with the caller.
    ''' </summary>
    Friend Shared Sub Update( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal drRow As clsDrPosPrinter _
            )
        Const THIS_PROC As String = "clsDbPosPrinter.Update"

        Using clsTimer As New TraceObject()
            Try

                Const SQL As String = _
                    "UPDATE [PosPrinter] " & _
                    "SET [Name] = @Name, [ReceiptName] = @ReceiptName, [Device] = @Device, [PrinterType] = @PrinterType, [WidthChars] = @WidthChars, [FontSize] = @FontSize, [CutDots] = @CutDots, [Active] = @Active " & _
                    "WHERE [PosPrinterID] = @PosPrinterID"

                Using scCommand As New SqlClient.SqlCommand(SQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The key is taken from the row too, so the row's own PosPrinterID decides
                    ' which record changes.
                    scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosPrinterID)
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                    scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
                    scCommand.Parameters.Add("@Device", SqlDbType.NVarChar).Value = drRow(FieldNameDevice)
                    scCommand.Parameters.Add("@PrinterType", SqlDbType.Int).Value = drRow(FieldNamePrinterType)
                    scCommand.Parameters.Add("@WidthChars", SqlDbType.Int).Value = drRow(FieldNameWidthChars)
                    scCommand.Parameters.Add("@FontSize", SqlDbType.Float).Value = drRow(FieldNameFontSize)
                    scCommand.Parameters.Add("@CutDots", SqlDbType.Int).Value = drRow(FieldNameCutDots)
                    scCommand.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTimer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTimer.Exception(ex)
                Throw New ApplicationException(THIS_PROC & ": Error updating record in table ""PosPrinter"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial update that builds its SET list the same way as the non-transactional ParamArray
    ''' overload, but is enlisted in stTransaction. Its change therefore commits or rolls back
    ''' together with the caller's other statements.
    ''' </summary>
    Friend Shared Sub Update( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal guidPosPrinterID As Guid, _
            ByVal ParamArray aspParams() As SqlParameter _
            )
        Const THIS_PROC As String = "clsDbPosPrinter.Update"

        Using clsTimer As New TraceObject()

            Dim SQL As String
            Dim alColumns As New List(Of String)

            Try
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The same mapping applies here: "@CutDots" yields "[CutDots] = @CutDots", and
                    ' the entries are joined with commas below.
                    alColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                SQL = "UPDATE [PosPrinter] SET " & String.Join(", ", alColumns.ToArray) & " " & _
                    "WHERE [PosPrinterID] = @PosPrinterID"

                Using scCommand As New SqlCommand(SQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTimer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTimer.Exception(ex)
                Throw New ApplicationException(THIS_PROC & ": Error updating record in table ""PosPrinter"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first row the unfiltered query yields, or Nothing when the table has no rows.
    ''' The SELECT has no ORDER BY, so the server decides which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosPrinter
        Const THIS_PROC As String = "clsDbPosPrinter.GetDataRow"

        Using clsTimer As New TraceObject()
            Dim drRet As clsDrPosPrinter = Nothing

            Try

                Const SQL As String = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] FROM [PosPrinter]"

                ' Unlike the Update overloads, each read opens and closes its own connection from
                ' g_strConnectionString, so reads never take part in a caller's transaction.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(SQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The connection is already open, so Fill uses it as it is and leaves it
                        ' open for the Close below.
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPosPrinter
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    ' Only the first row is kept, cast to the typed row class; any
                                    ' further rows are dropped along with the table.
                                    drRet = CType(dtTable.Rows(0), clsDrPosPrinter)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTimer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTimer.Exception(ex)
                Throw New ApplicationException(THIS_PROC & ": Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

            ' Reached only when no exception escaped, so drRet holds either the first row or
            ' Nothing.
            Return drRet
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row matching all of the given parameters, each one an equality test on the
    ''' column named by that parameter. With no parameters, no WHERE clause is added and the result
    ''' is the same as the parameterless overload.
    ''' </summary>
    Friend Shared Function GetDataRow( _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDrPosPrinter
        Const THIS_PROC As String = "clsDbPosPrinter.GetDataRow"

        Using clsTimer As New TraceObject()
            Dim drRet As clsDrPosPrinter = Nothing

            Try

                Dim SQL As String
                Dim alWhere As New List(Of String)

                SQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@Device" yields "[Device] =
                    ' @Device".
                    alWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam
                ' Conditions are ANDed together: parameters @PrinterType and @Active give "WHERE
                ' [PrinterType] = @PrinterType AND [Active] = @Active". Join here is the Visual
                ' Basic runtime's Strings.Join.
                If alWhere.Count > 0 Then SQL &= " WHERE " & Join(alWhere.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(SQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameters are attached under the same names the WHERE text refers
                        ' to, so every placeholder has a value.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPosPrinter
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drRet = CType(dtTable.Rows(0), clsDrPosPrinter)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTimer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTimer.Exception(ex)
                Throw New ApplicationException(THIS_PROC & ": Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

            Return drRet
        End Using
    End Function

    ''' <summary>
    ''' Works like the filtered GetDataRow, but a parameter whose value is a String is matched with
    ''' LIKE. The caller therefore puts any wildcards in the value itself, for example "Kitchen%"
    ''' for names beginning with Kitchen. Any other value, including DBNull, is compared with =.
    ''' </summary>
    Friend Shared Function GetDataRowLike( _
            ParamArray aspParams() As SqlParameter _
            ) As clsDrPosPrinter
        Const THIS_PROC As String = "clsDbPosPrinter.GetDataRow"

        Using clsTimer As New TraceObject()
            Dim drRet As clsDrPosPrinter = Nothing

            Try

                Dim SQL As String
                Dim lWhere As New List(Of String)

                SQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' TypeOf applied to Nothing is False, so a parameter with no value takes the
                    ' equality branch.
                    If TypeOf (spParam.Value) Is String Then
                        lWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                ' For "@Name" = "Bar%" and "@Active" = True, the clause becomes "WHERE [Name] LIKE
                ' @Name AND [Active] = @Active".
                If lWhere.Count > 0 Then SQL &= " WHERE " & Join(lWhere.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(SQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPosPrinter
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drRet = CType(dtTable.Rows(0), clsDrPosPrinter)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTimer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTimer.Exception(ex)
                Throw New ApplicationException(THIS_PROC & ": Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

            Return drRet
        End Using
    End Function

    ''' <summary>
    ''' Looks up one printer by primary key and returns Nothing when no record has that ID.
    ''' </summary>
    Friend Shared Function GetDataRow( _
            ByVal guidPosPrinterID As Guid _
            ) As clsDrPosPrinter
        Const THIS_PROC As String = "clsDbPosPrinter.GetDataRow"

        Using clsTimer As New TraceObject()
            Dim drRet As clsDrPosPrinter = Nothing

            Try

                Const SQL As String = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter] " & _
                    "WHERE [PosPrinterID] = @PosPrinterID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(SQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers UniqueIdentifier from the Guid value, which is the
                        ' same type the Update overloads set explicitly.
                        scCommand.Parameters.AddWithValue("@PosPrinterID", guidPosPrinterID)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPosPrinter
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drRet = CType(dtTable.Rows(0), clsDrPosPrinter)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTimer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTimer.Exception(ex)
                Throw New ApplicationException(THIS_PROC & ": Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

            Return drRet
        End Using
    End Function

    ''' <summary>
    ''' Returns every record in a new clsDtPosPrinter. If there are no records the result is an
    ''' empty table, not Nothing, and the caller owns it.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosPrinter
        Const THIS_PROC As String = "clsDbPosPrinter.GetDataTable"

        Using clsTimer As New TraceObject()
            Dim dtRet As clsDtPosPrinter

            Try

                Const SQL As String = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(SQL, scConnection)
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' The table is created inside the adapter's Using but is not disposed
                            ' here, because it is the return value.
                            dtRet = New clsDtPosPrinter
                            sdaAdapter.Fill(dtRet)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTimer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTimer.Exception(ex)
                Throw New ApplicationException(THIS_PROC & ": Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

            ' dtRet is assigned on every path that reaches this line, since both handlers above
            ' end in Throw.
            Return dtRet
        End Using
    End Function

    ''' <summary>
    ''' Returns all records sorted by strOrderBy. ORDER BY needs column names in the statement text,
    ''' which SQL parameters cannot supply, so the text is concatenated into the query only after
    ''' IsValidOrderBy has approved it.
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
            ByVal strOrderBy As String _
            ) As clsDtPosPrinter
        Const THIS_PROC As String = "clsDbPosPrinter.GetDataTable"

        Using clsTimer As New TraceObject()
            Dim dtRet As clsDtPosPrinter

            Try

                ' Rejected text, including Nothing or blank, raises here and is then rewrapped by
                ' the general handler with the procedure name.
                If Not IsValidOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                Dim SQL As String = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter] " & _
                    "ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(SQL, scConnection)
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dtRet = New clsDtPosPrinter
                            sdaAdapter.Fill(dtRet)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTimer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTimer.Exception(ex)
                Throw New ApplicationException(THIS_PROC & ": Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

            Return dtRet
        End Using
    End Function

    ''' <summary>
    ''' Accepts a comma-separated list in which each item is one allowed column name, optionally in
    ''' square brackets, optionally followed by ASC or DESC. For "[Name] desc, Active", both "[Name]
    ''' desc" and " Active" pass, so the result is True.
    ''' </summary>
    Private Shared Function IsValidOrderBy( _
            ByVal strOrderBy As String _
            ) As Boolean
        ' Nothing, empty and all-blank text are rejected before any splitting.
        If String.IsNullOrWhiteSpace(strOrderBy) Then Return False

        ' The allowed names are the nine field-name constants for the same columns that the SELECT
        ' statements return.
        Dim astrColumns() As String = {FieldNamePosPrinterID, FieldNameName, FieldNameReceiptName, FieldNameDevice, _
            FieldNamePrinterType, FieldNameWidthChars, FieldNameFontSize, FieldNameCutDots, FieldNameActive}

        For Each strPart As String In strOrderBy.Split(","c)
            ' An empty separator array makes Split break on any white space, and
            ' RemoveEmptyEntries drops the blanks, so "  Name   ASC " becomes {"Name", "ASC"}.
            Dim astrWords() As String = strPart.Split(New Char() {}, StringSplitOptions.RemoveEmptyEntries)
            ' An empty item, such as the one after the trailing comma in "Name,", has no words and
            ' is refused. Three or more words, as in "Name ASC NULLS", are refused as well.
            If astrWords.Length = 0 OrElse astrWords.Length > 2 Then Return False

            Dim strColumn As String = astrWords(0)
            ' Brackets are stripped only when both are present with something between them; "[]"
            ' or "[Name" is left as is and then fails the lookup.
            If strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
                strColumn = strColumn.Substring(1, strColumn.Length - 2)
            End If

            Dim blnKnown As Boolean = False
            For Each strAllowed As String In astrColumns
                ' Names are compared case-insensitively, so any capitalization of an allowed name
                ' is accepted.
                If String.Equals(strAllowed, strColumn, StringComparison.OrdinalIgnoreCase) Then
                    blnKnown = True
                    Exit For
                End If
            Next strAllowed
            If Not blnKnown Then Return False

            ' A second word, when present, must be ASC or DESC in any case; anything else rejects
            ' the whole list.
            If astrWords.Length = 2 AndAlso _
                    Not String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) AndAlso _
                    Not String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
                Return False
            End If
        Next strPart

        ' Reached only after every comma-separated item has passed both checks.
        Return True
    End Function

    ''' <summary>
    ''' Returns every record matching all of the given parameters by equality, or the whole table
    ''' when none are given; when nothing matches, the result is an empty table.
    ''' </summary>
    Friend Shared Function GetDataTable( _
            ParamArray aspParams() As SqlParameter _
            ) As clsDtPosPrinter
        Const THIS_PROC As String = "clsDbPosPrinter.GetDataTable"

        Using clsTimer As New TraceObject()
            Dim dtRet As clsDtPosPrinter

            Try

                Dim SQL As String
                Dim alColumns As New List(Of String)

                SQL = "SELECT [PosPrinterID], [Name], [ReceiptName], [Device], [PrinterType], [WidthChars], [FontSize], [CutDots], [Active] " & _
                    "FROM [PosPrinter]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    alColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam
                ' Parameters @Active = True and @PrinterType = 2 give "WHERE [Active] = @Active
                ' AND [PrinterType] = @PrinterType", matching only rows where both hold.
                If alColumns.Count > 0 Then SQL &= " WHERE " & Join(alColumns.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(SQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dtRet = New clsDtPosPrinter
                            sdaAdapter.Fill(dtRet)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                clsTimer.Exception(ex)
                Throw

            Catch ex As Exception
                clsTimer.Exception(ex)
                Throw New ApplicationException(THIS_PROC & ": Error retrieving data from table ""PosPrinter"": " & ex.Message, ex)

            End Try

            Return dtRet
        End Using
    End Function

End Class
