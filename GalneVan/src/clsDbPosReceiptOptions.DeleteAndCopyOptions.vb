' Data access for the PosReceiptOptions table, whose rows are keyed by receipt name and option
' name and hold a sort order and a Boolean value. Delete, Update and CopyReceiptOptions send
' parameterized SQL over a connection the caller supplies, in some overloads inside the caller's
' transaction. GetDataTableSorted instead opens its own connection from the global connection
' string. The Param and LikeParam builders produce SqlParameter objects that the ParamArray Delete
' overloads and the two in-memory lookups turn into WHERE conditions, taking each parameter's name
' without its '@' as the column name. The lookups filter an already loaded clsDtPosReceiptOptions
' rather than the database, and most methods trace errors and rewrap them in ApplicationException.
Imports System.Data.SqlClient
Imports Valtatia.PropertyGridEditors

Partial Public NotInheritable Class clsDbPosReceiptOptions
    ''' <summary>
    ''' Deletes a row from table "PosReceiptOptions"
    ''' </summary>
    Friend Shared Sub Delete( _
     ByVal scConnection As SqlConnection, _
     ByVal ParamArray aspParams() As SqlParameter)

        ' The trace object wraps the whole body so that both catch blocks can report through it
        ' before the exception leaves the method.
        Using clsTrace As New TraceObject
            Try


                Dim strSQL As String
                Dim strWhere As New List(Of String)

                ' Build SQL and WHERE clauses
                strSQL = "DELETE FROM [PosReceiptOptions]"
                ' Each parameter becomes one equality test, and the tests are joined with AND. For
                ' example, ParamReceiptName and ParamReceiptOptionName together yield WHERE
                ' [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName.
                For Each spParam As SqlParameter In aspParams
                    ' The column name comes from the parameter name, so a name without the '@'
                    ' prefix is rejected before any SQL runs. The resulting ApplicationException
                    ' is then caught below and wrapped a second time.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name. The name is bracketed as an
                    ' identifier, while the value stays bound through the parameter.
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters there is no WHERE clause, so the statement removes every row
                ' in the table.
                If strWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                End If

                ' Execute query
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Sixty seconds, twice the SqlCommand default of thirty.
                    scCommand.CommandTimeout = 60
                    ' The same parameter objects whose names built the WHERE clause are bound
                    ' here, so names and placeholders match by construction.
                    scCommand.Parameters.AddRange(aspParams)
                    ' The affected row count is discarded, so deleting zero rows is not treated as
                    ' an error.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                ' Rethrown unchanged, so a thread abort is not converted into an
                ' ApplicationException like other failures.
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' The original exception is kept as InnerException and its message is appended, so
                ' callers see both the method context and the database error.
                Throw New ApplicationException("clsDbPosReceiptOptions.Delete: Error deleting data from table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Deletes a row from table "PosReceiptOptions"
    ''' </summary>
    Friend Shared Sub Delete( _
     ByVal scConnection As SqlConnection, _
     ByVal stTransaction As SqlTransaction, _
     ByVal strReceiptName As String, _
     ByVal strReceiptOptionName As String)

        Using clsTrace As New TraceObject
            Try


                Dim strSQL As String

                ' Both key columns are fixed, so this overload only removes rows matching one
                ' receipt name and option name pair and can never empty the whole table.
                strSQL = "DELETE FROM [PosReceiptOptions] WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

                ' The command joins the caller's transaction. A SqlConnection with an open
                ' transaction rejects commands that are not enlisted in it.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers NVarChar from the String arguments, unlike the VarChar
                    ' type set by the Param builders below.
                    scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                    scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceiptOptions.Delete: Error deleting data from table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try


        End Using
    End Sub

    ''' <summary>
    ''' Deletes a row from table "PosReceiptOptions"
    ''' </summary>
    Friend Shared Sub Delete( _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction, _
    ByVal ParamArray aspParams() As SqlParameter)
        Using clsTrace As New TraceObject
            Try


                Dim strSQL As String
                Dim strWhere As New List(Of String)

                ' Build SQL and WHERE clauses
                strSQL = "DELETE FROM [PosReceiptOptions]"
                ' The WHERE construction is the same as in the connection-only overload. The only
                ' difference is that the command below is enlisted in stTransaction.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' An empty ParamArray again deletes all rows, but here within the caller's
                ' transaction, so the caller can still roll it back.
                If strWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                End If

                ' Execute query
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceiptOptions.Delete: Error deleting data from table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Selects one row from table "PosReceiptOptions"
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable( _
     ByVal dtTable As clsDtPosReceiptOptions, _
     ByVal ParamArray aspParams() As SqlParameter) As clsDrPosReceiptOptions
        Using clsTrace As New TraceObject
            Dim strWhere As New List(Of String)
            Dim drRows As clsDrPosReceiptOptions()

            Try
                ' Each parameter becomes a DataColumn expression test rather than SQL, because the
                ' filter runs against the in-memory table. Strings are checked first, so a numeric
                ' string such as "5" is quoted before IsNumeric could treat it as a number.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        ' Single quotes are doubled inside the literal, so a value O'Neil becomes
                        ' ReceiptName = 'O''Neil'.
                        strWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' CStr on a Boolean gives True or False, which the expression syntax
                        ' accepts as literals.
                        strWhere.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CType(spParam.Value, Boolean)))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        ' Dates go into #...# literals in a fixed month-first format with seven
                        ' fractional digits, written with the invariant culture so the filter does
                        ' not depend on the current culture.
                        strWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' Numbers are formatted with the invariant culture, so the decimal
                        ' separator is always a period: 2.5, not 2,5.
                        strWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        ' A Guid is compared as its quoted string form.
                        strWhere.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        ' Any other value type lands here, including the DBNull.Value that
                        ' ParamReceiptOptionSortOrder produces for Nothing. A value of Nothing
                        ' fails on GetType instead, and both errors are wrapped by the catch
                        ' below.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' With no parameters the joined filter is empty and Select returns all rows, so
                ' the first row of the whole table comes back.
                drRows = dtTable.Select(String.Join(" AND ", strWhere.ToArray))
                ' No match returns Nothing rather than throwing, so callers must check the result.
                If (drRows Is Nothing) OrElse (drRows.Length = 0) Then Return Nothing

                ' When several rows match, only the first in Select's order is returned.
                Return drRows(0)
            Catch ex As Threading.ThreadAbortException
                ' Unlike in the Delete methods, a thread abort is rethrown here without being
                ' traced.
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceiptOptions.LookupDataRowFromTable: Error filtering data in table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' Selects multiple rows from table "PosReceiptOptions" and populates a data table
    ''' </summary>

    Friend Shared Function LookupDataTableFromTable( _
     ByVal dtTable As clsDtPosReceiptOptions, _
     ByVal ParamArray aspParams() As SqlParameter) As clsDtPosReceiptOptions
        Using clsTrace As New TraceObject

            Dim strWhere As New List(Of String)
            Dim drRows As clsDrPosReceiptOptions()
            Dim drRow As clsDrPosReceiptOptions
            Dim dtReturnTable As clsDtPosReceiptOptions

            Try
                ' A new, empty typed table receives copies of the matches, so the result is
                ' separate from dtTable.
                dtReturnTable = New clsDtPosReceiptOptions

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The filter is built exactly as in LookupDataRowFromTable. CBool here and
                    ' CType there give the same Boolean text.
                    If TypeOf spParam.Value Is String Then
                        strWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        strWhere.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        strWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        strWhere.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        strWhere.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' An empty parameter list matches every row, so the whole table is copied.
                drRows = dtTable.Select(String.Join(" AND ", strWhere.ToArray))

                If drRows IsNot Nothing Then
                    For Each drRow In drRows
                        ' ImportRow copies values and row state into dtReturnTable, leaving the
                        ' source rows in dtTable untouched.
                        dtReturnTable.ImportRow(drRow)
                    Next
                End If
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceiptOptions.LookupDataTableFromTable: Error filtering data in table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try

            ' When nothing matches, the empty table is returned, never Nothing.
            Return dtReturnTable
        End Using
    End Function

    ''' <summary>
    ''' Typed as VarChar, so the value is sent as a non-Unicode string, the same type
    ''' CopyReceiptOptions uses for receipt names.
    ''' </summary>
    Friend Shared Function ParamReceiptName(ByVal strReceiptName As String) As SqlParameter
        Return New SqlParameter("@ReceiptName", SqlDbType.VarChar) With {.Value = strReceiptName}
    End Function

    ''' <summary>
    ''' Wraps the text in % for a contains-style LIKE and escapes pattern characters so they match
    ''' literally: 50%_off becomes %50[%][_]off%. The [ replacement must run first, or the brackets
    ''' added for % and _ would be escaped again. Passed to Delete or the lookups, which compare
    ''' with =, it would match only the literal pattern text.
    ''' </summary>
    Friend Shared Function LikeParamReceiptName(ByVal strReceiptName As String) As SqlParameter
        Return New SqlParameter("@ReceiptName", SqlDbType.VarChar) With {.Value = "%" & strReceiptName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamReceiptOptionName(ByVal strReceiptOptionName As String) As SqlParameter
        Return New SqlParameter("@ReceiptOptionName", SqlDbType.VarChar) With {.Value = strReceiptOptionName}
    End Function

    ''' <summary>
    ''' Uses the same escaping and wildcard wrapping as LikeParamReceiptName, applied to the option
    ''' name column. A Nothing argument throws on the first Replace.
    ''' </summary>
    Friend Shared Function LikeParamReceiptOptionName(ByVal strReceiptOptionName As String) As SqlParameter
        Return New SqlParameter("@ReceiptOptionName", SqlDbType.VarChar) With {.Value = "%" & strReceiptOptionName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' A missing sort order is sent as DBNull.Value so the database receives NULL. Such a parameter
    ''' cannot be used with the lookups, which reject DBNull.
    ''' </summary>
    Friend Shared Function ParamReceiptOptionSortOrder(ByVal intReceiptOptionSortOrder As Integer?) As SqlParameter
        Dim spParam As New SqlParameter
        spParam.ParameterName = "@ReceiptOptionSortOrder"
        spParam.SqlDbType = SqlDbType.Int
        If Not intReceiptOptionSortOrder.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = intReceiptOptionSortOrder
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Sent as Bit, so True and False reach the database as 1 and 0.
    ''' </summary>
    Friend Shared Function ParamReceiptOptionValue(ByVal blnReceiptOptionValue As Boolean) As SqlParameter
        Return New SqlParameter("@ReceiptOptionValue", SqlDbType.Bit) With {.Value = blnReceiptOptionValue}
    End Function

    ''' <summary>
    ''' Updates a row in table "PosReceiptOptions"
    ''' </summary>
    Friend Shared Sub Update( _
     ByVal scConnection As SqlConnection, _
     ByVal strReceiptName As String, _
     ByVal strReceiptOptionName As String, _
     ByVal blnReceiptOptionValue As Boolean)
        Using clsTrace As New TraceObject
            Try


                Dim strSQL As String

                ' Only the value column changes; name, option name and sort order stay as they
                ' are. A key pair with no matching row updates nothing and raises no error.
                strSQL = "UPDATE [PosReceiptOptions] SET [ReceiptOptionValue] = @ReceiptOptionValue WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

                ' There is no transaction and no CommandTimeout here. The command therefore uses
                ' the default timeout and is rejected if the connection has an open transaction.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                    scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
                    scCommand.Parameters.AddWithValue("@ReceiptOptionValue", blnReceiptOptionValue)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceiptOptions.Update: Error updating record in table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try

        End Using
    End Sub

    Friend Shared Function GetDataTableSorted() As DataTable
        Using clsTrace As New TraceObject
            Try


                Dim strSQL As String
                Dim dtTable As DataTable

                ' Rows are ordered by ReceiptOptionSortOrder, but that column is not selected, so
                ' the returned table carries the order only as row sequence.
                strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionValue] FROM [PosReceiptOptions] ORDER BY [ReceiptOptionSortOrder]"

                ' Opens its own connection from the global connection string, so it needs no
                ' caller-supplied connection and never joins a caller's transaction.
                Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' A plain DataTable named after the table is filled, not a
                            ' clsDtPosReceiptOptions, so callers get untyped rows.
                            dtTable = New DataTable("PosReceiptOptions")
                            sdaAdapter.Fill(dtTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

                Return dtTable
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceiptOptions.GetTableData: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try

        End Using
    End Function

    ''' <summary>
    ''' The destination rows are deleted before the copy. Copying a layout onto itself changes
    ''' nothing. The two statements run in one transaction, so if the insert fails the destination
    ''' keeps its rows. The connection must already be open. Errors reach the caller as raw
    ''' SqlExceptions, not wrapped in ApplicationException.
    ''' </summary>
    Friend Shared Sub CopyReceiptOptions(ByVal scConnection As SqlClient.SqlConnection, ByVal strSource As String, ByVal strDest As String)
        Dim strSQL As String

        ' BeginTransaction fails if the caller's connection already has a transaction, since
        ' SqlConnection does not support parallel transactions.
        Using stTransaction As SqlClient.SqlTransaction = scConnection.BeginTransaction()
            ' Clears the destination first so the copied rows do not sit beside rows already
            ' stored under strDest. With source A and destination B, every existing B row goes.
            strSQL = "DELETE FROM [PosReceiptOptions] WHERE [ReceiptName] = @ReceiptName AND [ReceiptName] <> @OldReceiptName"
            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strDest
                scCommand.Parameters.Add("@OldReceiptName", SqlDbType.VarChar).Value = strSource
                scCommand.ExecuteNonQuery()
            End Using

            ' Copies each source row with only ReceiptName replaced. If A holds options X and Y, B
            ' gets X and Y with A's sort orders and values. The read runs in the same transaction,
            ' after the delete above.
            strSQL = "INSERT INTO [PosReceiptOptions] ([ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]) " & _
                "SELECT @NewReceiptName, [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] WHERE [ReceiptName] = @OldReceiptName AND [ReceiptName] <> @NewReceiptName"
            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                scCommand.Parameters.Add("@OldReceiptName", SqlDbType.VarChar).Value = strSource
                scCommand.Parameters.Add("@NewReceiptName", SqlDbType.VarChar).Value = strDest
                scCommand.ExecuteNonQuery()
            End Using

            ' Without this Commit, leaving the Using block disposes the transaction and rolls both
            ' statements back.
            stTransaction.Commit()
        End Using
    End Sub

    Partial Public Class clsDtPosReceiptOptions
        Inherits TypedTableBase(Of clsDrPosReceiptOptions)

        ''' <summary>
        ''' Sets the table name, then runs InitClass between BeginInit and EndInit so the setup is
        ''' applied as one batch.
        ''' </summary>
        Public Sub New()
            Me.TableName = "PosReceiptOptions"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings from an existing table, not its columns or rows.
        ''' CaseSensitive, Locale and Namespace are copied only when they differ from the owning
        ''' DataSet, so table must belong to a DataSet because table.DataSet is read without a
        ''' check.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            Me.TableName = table.TableName
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If table.Locale.ToString <> table.DataSet.Locale.ToString Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Used by deserialization: the base constructor restores the table state, and InitVars
        ''' runs afterwards.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' Each column property returns its stored DataColumn field directly, without any lookup by
        ''' name in Columns.
        ''' </summary>
        Public ReadOnly Property ReceiptNameColumn() As DataColumn
            Get
                Return m_dcReceiptName
            End Get
        End Property

        Public ReadOnly Property ReceiptOptionNameColumn() As DataColumn
            Get
                Return m_dcReceiptOptionName
            End Get
        End Property

        Public ReadOnly Property ReceiptOptionSortOrderColumn() As DataColumn
            Get
                Return m_dcReceiptOptionSortOrder
            End Get
        End Property

        Public ReadOnly Property ReceiptOptionValueColumn() As DataColumn
            Get
                Return m_dcReceiptOptionValue
            End Get
        End Property

        ''' <summary>
        ''' Same value as Rows.Count, which includes rows marked deleted but not yet accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Casts the row at index to the typed row class. An index outside 0 to Count - 1 throws
        ''' from Rows.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPosReceiptOptions
            Get
                Return CType(Me.Rows(index), clsDrPosReceiptOptions)
            End Get
        End Property

        ''' <summary>
        ''' The row must not already belong to another table; Rows.Add throws for a row attached
        ''' elsewhere.
        ''' </summary>
        Public Sub AddPosReceiptOptionsRow(ByVal row As clsDrPosReceiptOptions)
            Me.Rows.Add(row)
        End Sub
    End Class

End Class
