' Deletes rows from the SQL table PosMarkdownBarcodes, filters typed in-memory copies of that
' table, and builds the SqlParameters both jobs consume. The Delete overloads differ in who owns
' the connection: the method's own connection from g_strConnectionString, a connection the caller
' supplies, or a connection plus a transaction. The ParamArray overloads turn each parameter name
' into an equality test joined with AND. The Lookup functions never touch the database; they
' translate the same parameters into a DataTable.Select expression with literal values. The Param
' helpers name each parameter after its column, so their output fits both paths. Failures go to
' objPerfTrace.Exception and are rethrown wrapped in ApplicationException, except
' ThreadAbortException.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPosMarkdownBarcodes
	
    ''' <summary>
    ''' Opens its own connection, deletes the row with this ID, and closes the connection. An ID
    ''' that matches nothing affects zero rows without raising an error, and the affected-row count
    ''' is discarded.
    ''' </summary>
    Friend Shared Sub Delete(intID As Integer)
        ' objPerfTrace wraps the whole body so that the catch blocks can report an exception to it
        ' before rethrowing.
        Using objPerfTrace = New TraceObject
            Try
                Dim strSql =
                    "DELETE FROM [PosMarkdownBarcodes] WHERE [ID] = @ID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSql, scConnection)
                        ' A 60-second command timeout; a slower delete raises SqlException, which
                        ' the generic catch below wraps.
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddWithValue("@ID", intID)
                        cmdCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' A thread abort is reported and then rethrown unchanged, so it keeps its own type
                ' instead of becoming an ApplicationException.
                objPerfTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                ' The wrapper names the method and table and keeps the original exception as
                ' InnerException, so callers can still reach the SqlException.
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Delete: Error deleting data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Delete(ParamArray aspParams() As SqlParameter)
        Using objPerfTrace = New TraceObject
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim ls_where As New List(Of String)

	            strSql =
                    "DELETE FROM [PosMarkdownBarcodes]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    For Each spParam In aspParams
                        ' The column name is derived by removing the '@', so a name without it is
                        ' refused; this exception is then wrapped again by the outer catch.
                        If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        ' Trim removes '@' from both ends of the name, and the result is placed in
                        ' the SQL text inside brackets, so each parameter name must match a real
                        ' column name or the server rejects the statement.
                        ls_where.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next
                    If ls_where.Count > 0 Then
                        ' Join here is the Visual Basic Strings.Join, which works the same as
                        ' String.Join for this array.
                        strSql &= " WHERE " & Join(ls_where.ToArray, " AND ")
                    End If

                    Using cmdCommand As New SqlCommand(strSql, scConnection)
                        cmdCommand.CommandTimeout = 60
	                    ' The caller's SqlParameter objects themselves are added to this command,
	                    ' so their names must match the placeholders built above exactly.
	                    cmdCommand.Parameters.AddRange(aspParams)
                        cmdCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objPerfTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Delete: Error deleting data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Uses a connection the caller owns, which must already be open; it is neither opened nor
    ''' closed here, so several deletes can share one connection.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, intID As Integer)
        Using objPerfTrace = New TraceObject
            Try
                Dim strSql =
                    "DELETE FROM [PosMarkdownBarcodes] WHERE [ID] = @ID"

                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@ID", intID)
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objPerfTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Delete: Error deleting data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same WHERE construction as the self-connecting ParamArray overload, including deleting every
    ''' row when no parameters are passed, but run on the caller's open connection.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using objPerfTrace = New TraceObject
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim ls_where As New List(Of String)

                strSql =
                    "DELETE FROM [PosMarkdownBarcodes]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ls_where.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If ls_where.Count > 0 Then
                    strSql &= " WHERE " & Join(ls_where.ToArray, " AND ")
                End If

                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objPerfTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Delete: Error deleting data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Enlists the delete in the caller's transaction, so it commits or rolls back together with
    ''' the caller's other work on that connection.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, intID As Integer)
        Using objPerfTrace = New TraceObject
            Try
                Dim strSql =
                    "DELETE FROM [PosMarkdownBarcodes] WHERE [ID] = @ID"

                ' SqlClient refuses to execute a command on a connection with a pending local
                ' transaction unless the command's Transaction is set, which this constructor
                ' does.
                Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@ID", intID)
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objPerfTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Delete: Error deleting data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Transactional form of the ParamArray delete; an empty parameter list still deletes every
    ''' row, but only inside the caller's transaction.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction,  ParamArray aspParams() As SqlParameter)
        Using objPerfTrace = New TraceObject
            Try
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim ls_where As New List(Of String)

                strSql =
                    "DELETE FROM [PosMarkdownBarcodes]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ls_where.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If ls_where.Count > 0 Then
                    strSql &= " WHERE " & Join(ls_where.ToArray, " AND ")
                End If

                Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objPerfTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.Delete: Error deleting data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Filters an already loaded table in memory and returns the first row Select yields, or
    ''' Nothing when nothing matches. With no parameters the filter is empty, so the first row of
    ''' the whole table is returned.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(dtTable As clsDtPosMarkdownBarcodes, ParamArray aspParams() As SqlParameter) As clsDrPosMarkdownBarcodes
        Using objPerfTrace = New TraceObject
            Dim spParam As SqlParameter
            Dim sa_where As New List(Of String)
            Dim dra_data As clsDrPosMarkdownBarcodes()

            Try
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The String branch comes before the IsNumeric test, so numeric-looking
                    ' strings stay quoted. Single quotes are doubled for the expression parser,
                    ' for example O'Brien becomes Barcode = 'O''Brien'.
                    If TypeOf spParam.Value Is String Then
                        sa_where.Add(spParam.ParameterName.Substring(1) & " = '" & CType(spParam.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean
                        ' CStr of a Boolean yields True or False, which the DataTable expression
                        ' parser reads as a Boolean literal.
                        sa_where.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CType(spParam.Value, Boolean)))
                    ElseIf TypeOf spParam.Value Is Date
                        ' Dates are written as #MM/dd/yyyy HH:mm:ss.fffffff# with the invariant
                        ' culture, so the filter parses the same way whatever the thread's culture
                        ' is.
                        sa_where.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value)
                        ' Numbers are formatted with the invariant culture so the decimal
                        ' separator is always a dot, for example ParamAmount(2.5D) gives Amount =
                        ' 2.5.
                        sa_where.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid
                        ' Guid values are compared as quoted strings in their default ToString
                        ' form.
                        sa_where.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        ' A value of any type not handled above stops the lookup, and the outer
                        ' catch wraps it with the method's own message.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' The conditions are joined with AND, so a row must match every parameter.
                dra_data = CType(dtTable.Select(String.Join(" AND ", sa_where.ToArray)), clsDrPosMarkdownBarcodes())

                ' No match gives Nothing rather than an exception, so callers must test the
                ' result.
                If dra_data Is Nothing OrElse dra_data.Length = 0 Then Return Nothing

                Return dra_data(0)

            Catch ex As System.Threading.ThreadAbortException
                ' Unlike Delete, the thread abort is rethrown without being reported to
                ' objPerfTrace.
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.LookupDataRowFromTable: Error filtering data in table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the same filter as LookupDataRowFromTable but copies every match into a new typed
    ''' table, leaving dtTable unchanged; when nothing matches, an empty table is returned.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(dtTable As clsDtPosMarkdownBarcodes, ParamArray aspParams() As SqlParameter) As clsDtPosMarkdownBarcodes
        Using objPerfTrace = New TraceObject
            Dim spParam As SqlParameter
            Dim sa_where As New List(Of String)
            Dim dra_data As clsDrPosMarkdownBarcodes()
            Dim dra_row As clsDrPosMarkdownBarcodes
            Dim dtData As clsDtPosMarkdownBarcodes

            Try
                ' Built with the public constructor, so the result has the PosMarkdownBarcodes
                ' table name and the columns set up by InitClass before any rows are imported.
                dtData = New clsDtPosMarkdownBarcodes

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        sa_where.Add(spParam.ParameterName.Substring(1) & " = '" & CType(spParam.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean
                        sa_where.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CType(spParam.Value, Boolean)))
                    ElseIf TypeOf spParam.Value Is Date
                        sa_where.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value)
                        sa_where.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid
                        sa_where.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                dra_data = CType(dtTable.Select(String.Join(" AND ", sa_where.ToArray)), clsDrPosMarkdownBarcodes())
                If Not dra_data Is Nothing Then
                    For Each dra_row In dra_data
                        ' ImportRow copies the row's values and row state into dtData; the source
                        ' row stays in dtTable.
                        dtData.ImportRow(dra_row)
                    Next
                End If

                Return dtData

            Catch ex As System.Threading.ThreadAbortException
                Throw

            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdownBarcodes.LookupDataTableFromTable: Error filtering data in table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
        End Using
    End Function
	
    Partial Public Class clsDtPosMarkdownBarcodes
        Inherits TypedTableBase(Of clsDrPosMarkdownBarcodes)

        ''' <summary>
        ''' Column handles returned by the Column properties; the serialization constructor
        ''' refreshes them through InitVars.
        ''' </summary>
        Private m_dcID As DataColumn
        Private m_dcBarcode As DataColumn
        Private m_dcAmount As DataColumn
        Private m_dcEnabled As DataColumn

        ''' <summary>
        ''' BeginInit and EndInit bracket InitClass so the column setup is applied as one
        ''' initialization.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "PosMarkdownBarcodes"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from another table. CaseSensitive, Locale and Namespace are
        ''' copied only when they differ from that table's DataSet, and table.DataSet must not be
        ''' Nothing. No columns are created here.
        ''' </summary>
        Friend Sub New(table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then Me.CaseSensitive = table.CaseSensitive
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then Me.Locale = table.Locale
            If table.Namespace <> table.DataSet.Namespace Then Me.Namespace = table.Namespace
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Deserialization path: the base constructor restores schema and rows, then InitVars
        ''' reconnects the column fields to the restored columns.
        ''' </summary>
        Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property IDColumn() As DataColumn
            Get
                Return Me.m_dcID
            End Get
        End Property

        Public ReadOnly Property BarcodeColumn() As DataColumn
            Get
                Return Me.m_dcBarcode
            End Get
        End Property

        Public ReadOnly Property AmountColumn() As DataColumn
            Get
                Return Me.m_dcAmount
            End Get
        End Property

        Public ReadOnly Property EnabledColumn() As DataColumn
            Get
                Return Me.m_dcEnabled
            End Get
        End Property

        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at index to the typed row; an index outside 0 to Count - 1 throws from the
        ''' Rows collection.
        ''' </summary>
        Default Public ReadOnly Property Item(index As Integer) As clsDrPosMarkdownBarcodes
            Get
                Return CType(Me.Rows(index), clsDrPosMarkdownBarcodes)
            End Get
        End Property

        Public Event PosMarkdownBarcodesRowChanging As PosMarkdownBarcodesRowChangeEventHandler

        Public Event PosMarkdownBarcodesRowChanged As PosMarkdownBarcodesRowChangeEventHandler

        Public Event PosMarkdownBarcodesRowDeleting As PosMarkdownBarcodesRowChangeEventHandler

    End Class

    ''' <summary>
    ''' Each helper names its parameter after its column with a leading '@', which is what Delete
    ''' turns into [ID] and what the Lookup functions strip to get the column name.
    ''' </summary>
    Friend Shared Function ParamID(intID As Integer) As SqlParameter
        Return New SqlParameter With {
            .ParameterName = "@ID",
            .SqlDbType = SqlDbType.Int,
            .Value = intID
        }
    End Function

    ''' <summary>
    ''' No Size is set, so the length comes from the supplied string.
    ''' </summary>
    Friend Shared Function ParamBarcode(strBarcode As String) As SqlParameter
        Return New SqlParameter With {
            .ParameterName = "@Barcode",
            .SqlDbType = SqlDbType.VarChar,
            .Value = strBarcode
        }
    End Function

    ''' <summary>
    ''' Builds a contains-pattern for SQL LIKE. '[' is escaped first so the brackets added for '%'
    ''' and '_' are not escaped again, for example A_1 becomes %A[_]1%. A Nothing strBarcode throws
    ''' on Replace.
    ''' </summary>
    Friend Shared Function LikeParamBarcode(strBarcode As String) As SqlParameter
                Return New SqlParameter With {
                    .ParameterName = "@Barcode",
                    .SqlDbType = SqlDbType.VarChar,
                    .Value = "%" & strBarcode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
                    }
                End Function
    ''' <summary>
    ''' Precision and Scale are left unset on this Decimal parameter.
    ''' </summary>
    Friend Shared Function ParamAmount(decAmount As Decimal) As SqlParameter
        Return New SqlParameter With {
            .ParameterName = "@Amount",
            .SqlDbType = SqlDbType.Decimal,
            .Value = decAmount
        }
    End Function

    ''' <summary>
    ''' The Boolean is sent as a SQL bit.
    ''' </summary>
    Friend Shared Function ParamEnabled(blnEnabled As Boolean) As SqlParameter
        Return New SqlParameter With {
            .ParameterName = "@Enabled",
            .SqlDbType = SqlDbType.Bit,
            .Value = blnEnabled
        }
    End Function

End Class
