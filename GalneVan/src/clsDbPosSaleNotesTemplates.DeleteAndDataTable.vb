' Deletes rows from the PosSaleNotesTemplates table, filters rows of an in-memory typed table,
' builds SQL parameters for its two columns, and declares the typed DataTable class itself. The
' Delete overloads come in three connection modes: a private connection opened from
' g_strConnectionString, a caller's connection, or a caller's connection plus transaction. Each
' mode either deletes by key or turns a list of parameters into equality criteria joined by AND.
' The lookup methods turn the same kind of parameter list into a DataTable.Select filter
' expression instead of SQL. The Param helpers produce the "@" + column-name parameters that both
' of those paths expect.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Runtime.Serialization

Imports GalneVan.modGlobals

Partial Public NotInheritable Class clsDbPosSaleNotesTemplates

    '------------------------------------------------------------------------------
    '>>>>> Delete methods
    '------------------------------------------------------------------------------
#Region "Delete methods"

    '-------------------------------------------------------------------------------
    '   Delete: executes delete by single key SQL statement
    '-------------------------------------------------------------------------------
    Friend Shared Sub Delete(
        ByVal intSaleNotesTemplateID As Integer)

        ' The trace scope wraps the whole call, so any failure is logged through [to].Exception
        ' before it leaves the method.
        Using [to] = New TraceObject()
            Try
                '---------------------------------------------------------------------------
                ' Build the SQL statement, add parameters and execute
                '---------------------------------------------------------------------------
                ' Build SQL statement
                Dim strSql As String
                ' The key is passed as a parameter rather than concatenated into the text; if no
                ' row has this ID the statement simply affects nothing and no error is raised.
                strSql = "DELETE FROM [PosSaleNotesTemplates]" & _
                    " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                ' Create connection
                Using cn As New SqlConnection(g_strConnectionString)

                    ' This overload owns its connection, and the Using block disposes it even when
                    ' the command throws.
                    cn.Open()

                    ' Create command
                    Using cm As New SqlCommand(strSql, cn)
                        ' Allows 60 seconds instead of the SqlCommand default of 30 before the
                        ' delete times out.
                        cm.CommandTimeout = 60
                        ' Parameters
                        cm.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
                        ' Execute
                        cm.ExecuteNonQuery()
                    End Using

                    ' Closes on the success path; on an exception the enclosing Using disposes and
                    ' closes the connection instead.
                    cn.Close()

                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown as is, so it is not wrapped in an
                ' ApplicationException like other errors.
                [to].Exception(ex)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                ' Any other error, including a failed open or a constraint violation, is rethrown
                ' with the method and table named in the message and the original kept as
                ' InnerException.
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Delete: Error deleting data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    '-------------------------------------------------------------------------------
    '   Delete: executes custom delete SQL statement
    '-------------------------------------------------------------------------------
    Friend Shared Sub Delete(
        ByVal ParamArray aspParams() As SqlParameter)

        ' Deletes every row whose columns equal all the given parameter values, opening its own
        ' connection.
        Using [to] = New TraceObject()
            Try
                '---------------------------------------------------------------------------
                ' Build the SQL statement, add parameters and execute
                '---------------------------------------------------------------------------
                ' Collection for criteria
                Dim lstrWhere As New List(Of String)

                ' Build SQL statement
                Dim strSql As String
                ' When no parameters are passed no WHERE clause is added below, so the statement
                ' deletes every row in the table.
                strSql = "DELETE FROM [PosSaleNotesTemplates]"

                ' Create connection
                Using cn As New SqlConnection(g_strConnectionString)

                    ' The connection is opened before the parameter names are checked, so a badly
                    ' named parameter still opens and then disposes a connection.
                    cn.Open()

                    ' Iterate criteria parameters
                    For Each par As SqlParameter In aspParams
                        ' Check parameter name
                        If Not par.ParameterName.StartsWith("@") Then
                            ' Column names are taken from parameter names, so each name must start
                            ' with "@". This ApplicationException is raised inside the Try and
                            ' therefore reaches the caller wrapped once more with the Delete
                            ' prefix.
                            Throw New ApplicationException(
                                "Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                        End If
                        ' Add SQL criterion
                        lstrWhere.Add("[" & par.ParameterName.Trim("@"c) & "] = " & par.ParameterName)
                    Next

                    ' Add criteria to SQL
                    If lstrWhere.Count > 0 Then
                        ' Example with both Param helpers: "DELETE FROM [PosSaleNotesTemplates]
                        ' WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID AND
                        ' [SaleNotesTemplateText] = @SaleNotesTemplateText". Only "=" is
                        ' generated, so a parameter from LikeParamSaleNotesTemplateText is
                        ' compared literally, with its % signs and bracket escapes left in place.
                        strSql = strSql & " WHERE " & Join(lstrWhere.ToArray, " AND ")
                    End If

                    ' Create command
                    Using cm As New SqlCommand(strSql, cn)
                        ' The caller's own SqlParameter objects are added to the command, not
                        ' copies of them, and their values are bound to the names used in the
                        ' WHERE text.
                        cm.CommandTimeout = 60
                        ' Parameters
                        cm.Parameters.AddRange(aspParams)
                        ' Execute
                        cm.ExecuteNonQuery()
                    End Using

                    ' Same explicit close as the key overload; disposal handles the failure path.
                    cn.Close()

                End Using
            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Delete: Error deleting data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    '-------------------------------------------------------------------------------
    '   Delete: executes delete by single key SQL statement
    '-------------------------------------------------------------------------------
    Friend Shared Sub Delete(
        ByVal scConnection As SqlConnection,
        ByVal intSaleNotesTemplateID As Integer)

        ' This overload uses the caller's connection, which must already be open; it is neither
        ' opened nor closed here.
        Using [to] = New TraceObject()
            Try
                '---------------------------------------------------------------------------
                ' Build the SQL statement, add parameters and execute
                '---------------------------------------------------------------------------
                ' Build SQL statement
                Dim strSql As String
                ' No transaction is attached to the command. If the caller's connection has a
                ' pending local transaction, SqlCommand refuses to execute, and the transaction
                ' overloads must be used instead.
                strSql = "DELETE FROM [PosSaleNotesTemplates]" & _
                    " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                ' Create command
                Using cm As New SqlCommand(strSql, scConnection)
                    ' Same 60-second timeout as the other overloads.
                    cm.CommandTimeout = 60
                    ' Parameters
                    cm.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
                    ' Execute
                    cm.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                ' The caller's connection stays open and usable after this wrapped error is
                ' thrown.
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Delete: Error deleting data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    '-------------------------------------------------------------------------------
    '   Delete: executes custom delete SQL statement
    '-------------------------------------------------------------------------------
    Friend Shared Sub Delete(
        ByVal scConnection As SqlConnection,
        ByVal ParamArray aspParams() As SqlParameter)

        ' Custom-criteria delete on the caller's already open connection; the caller keeps
        ' ownership of the connection.
        Using [to] = New TraceObject()
            Try
                '---------------------------------------------------------------------------
                ' Build the SQL statement, add parameters and execute
                '---------------------------------------------------------------------------
                ' Collection for criteria
                Dim lstrWhere As New List(Of String)

                ' Build SQL statement
                Dim strSql As String
                ' As in the other custom overload, an empty parameter list leaves the statement
                ' without WHERE and removes all rows.
                strSql = "DELETE FROM [PosSaleNotesTemplates]"

                ' Iterate criteria parameters
                For Each par As SqlParameter In aspParams
                    ' Check parameter name
                    If Not par.ParameterName.StartsWith("@") Then
                        ' Validation happens before any command is created, so nothing is sent to
                        ' the server for a bad name.
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    End If
                    ' Add SQL criterion
                    lstrWhere.Add("[" & par.ParameterName.Trim("@"c) & "] = " & par.ParameterName)
                Next

                ' Add criteria to SQL
                If lstrWhere.Count > 0 Then
                    ' Each parameter contributes "[Name] = @Name"; Trim removes "@" from both ends
                    ' of the name, so "@ID" becomes "[ID]".
                    strSql = strSql & " WHERE " & Join(lstrWhere.ToArray, " AND ")
                End If

                ' Create command
                Using cm As New SqlCommand(strSql, scConnection)
                    ' Timeout applies to this single statement only; the connection's own settings
                    ' are untouched.
                    cm.CommandTimeout = 60
                    ' Parameters
                    cm.Parameters.AddRange(aspParams)
                    ' Execute
                    cm.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Delete: Error deleting data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    '-------------------------------------------------------------------------------
    '   Delete: executes delete by single key SQL statement
    '-------------------------------------------------------------------------------
    Friend Shared Sub Delete(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal intSaleNotesTemplateID As Integer)

        ' The command is enlisted in stTransaction, so the delete only becomes permanent if the
        ' caller commits. The transaction must belong to scConnection.
        Using [to] = New TraceObject()
            Try
                '---------------------------------------------------------------------------
                ' Build the SQL statement, add parameters and execute
                '---------------------------------------------------------------------------
                ' Build SQL statement
                Dim strSql As String
                ' Key delete inside the caller's transaction; a missing key affects no rows and
                ' does not fail the transaction.
                strSql = "DELETE FROM [PosSaleNotesTemplates]" & _
                    " WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

                ' Create command
                Using cm As New SqlCommand(strSql, scConnection, stTransaction)
                    ' A lock wait inside a long transaction counts against this 60-second limit.
                    cm.CommandTimeout = 60
                    ' Parameters
                    cm.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
                    ' Execute
                    cm.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                ' The method does not roll back on error; deciding between commit and rollback is
                ' left to the caller who owns stTransaction.
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Delete: Error deleting data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    '-------------------------------------------------------------------------------
    '   Delete: executes custom delete SQL statement
    '-------------------------------------------------------------------------------
    Friend Shared Sub Delete(
        ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal ParamArray aspParams() As SqlParameter)

        ' Custom-criteria delete run inside the caller's transaction.
        Using [to] = New TraceObject()
            Try
                '---------------------------------------------------------------------------
                ' Build the SQL statement, add parameters and execute
                '---------------------------------------------------------------------------
                ' Collection for criteria
                Dim lstrWhere As New List(Of String)

                ' Build SQL statement
                Dim strSql As String
                ' No parameters means an unfiltered delete of the whole table inside the
                ' transaction.
                strSql = "DELETE FROM [PosSaleNotesTemplates]"

                ' Iterate criteria parameters
                For Each par As SqlParameter In aspParams
                    ' Check parameter name
                    If Not par.ParameterName.StartsWith("@") Then
                        ' Raised before execution, so the transaction is not touched by a misnamed
                        ' parameter.
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    End If
                    ' Add SQL criterion
                    lstrWhere.Add("[" & par.ParameterName.Trim("@"c) & "] = " & par.ParameterName)
                Next

                ' Add criteria to SQL
                If lstrWhere.Count > 0 Then
                    ' Criteria are joined with AND in parameter order, so every condition must
                    ' match for a row to be deleted.
                    strSql = strSql & " WHERE " & Join(lstrWhere.ToArray, " AND ")
                End If

                ' Create command
                Using cm As New SqlCommand(strSql, scConnection, stTransaction)
                    ' Timeout for the single statement executed under the transaction.
                    cm.CommandTimeout = 60
                    ' Parameters
                    cm.Parameters.AddRange(aspParams)
                    ' Execute
                    cm.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                [to].Exception(ex)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.Delete: Error deleting data from table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region

    '------------------------------------------------------------------------------
    '>>>>> Lookup DataRow singleton methods
    '------------------------------------------------------------------------------
#Region "Lookup DataRow singleton methods"

    '----------------------------------------------------------------------------
    '   LookupDataRowFromTable: returns the first data row with values compared to the specified search criteria
    '----------------------------------------------------------------------------
    Friend Shared Function LookupDataRowFromTable(
        ByVal dtTable As clsDtPosSaleNotesTemplates,
        ByVal ParamArray aspParams() As SqlParameter) As clsDrPosSaleNotesTemplates

        ' Searches an already loaded typed table in memory and returns its first matching row, or
        ' Nothing when none match.
        Using [to] = New TraceObject()

            ' Setup criteria string list
            Dim lstrCriteria As New List(Of String)

            ' Everything that can fail is inside this Try, including Nothing values in the
            ' parameter list and bad filter syntax.
            Try
                ' Iterate specified parameters
                Dim par As SqlParameter
                ' The loop builds DataTable.Select expression text, not SQL, so column names are
                ' unbracketed and values are written as literals. The order of the type checks
                ' matters. String comes first, so "123" stays quoted. Boolean comes before
                ' IsNumeric because IsNumeric treats Boolean values as numeric. For example,
                ' O'Neil becomes 'O''Neil', True becomes True, 12.5 becomes 12.5 under the
                ' invariant culture even on a comma-decimal system, and dates are written between
                ' # delimiters in MM/dd/yyyy HH:mm:ss.fffffff form.
                For Each par In aspParams
                    ' Check for prefix
                    If Not par.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    ' Check data type
                    If TypeOf par.Value Is String Then
                        ' Add like criteria to string list
                        lstrCriteria.Add(par.ParameterName.Substring(1) & " = '" & CType(par.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf par.Value Is Boolean Then
                        ' Add boolean criteria to string list
                        lstrCriteria.Add(par.ParameterName.Substring(1) & " = " & CStr(CType(par.Value, Boolean)))
                    ElseIf TypeOf par.Value Is Date Then
                        ' Add date criteria to string list
                        lstrCriteria.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, par.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", par.Value))
                    ElseIf IsNumeric(par.Value) Then
                        ' Add numeric criteria to string list
                        lstrCriteria.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, par.ParameterName.Substring(1) & " = {0}", par.Value))
                    ElseIf TypeOf par.Value Is Guid Then
                        ' Add guid criteria to string list
                        lstrCriteria.Add(par.ParameterName.Substring(1) & " = '" & par.Value.ToString() & "'")
                    Else
                        ' Any other type, such as DBNull, ends up here. A parameter whose Value is
                        ' Nothing fails earlier on GetType with a NullReferenceException, which
                        ' the general Catch then wraps.
                        Throw New ApplicationException("Cannot select by data type '" & par.Value.GetType.ToString & "' on field [" & par.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Filter the rows
                Dim ardrFiltered As clsDrPosSaleNotesTemplates() =
                    CType(
                        dtTable.Select(String.Join(" AND ", lstrCriteria.ToArray())),
                        clsDrPosSaleNotesTemplates())

                ' Check values found
                If ardrFiltered Is Nothing OrElse ardrFiltered.Length = 0 Then Return Nothing

                ' Return result
                Return ardrFiltered(0)
            Catch ex As Threading.ThreadAbortException
                ' Unlike the Delete methods, a thread abort here is rethrown without being logged.
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                ' Failures from Select, such as a parameter name that is not a column of dtTable,
                ' are reported with this method's name.
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.LookupDataRowFromTable: Error filtering data in table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using

    End Function

#End Region

    '------------------------------------------------------------------------------
    '>>>>> Lookup DataTable methods
    '------------------------------------------------------------------------------
#Region "Lookup DataTable methods"

    '----------------------------------------------------------------------------
    '   LookupDataTableFromTable: returns a data table with rows containing values compared to the specified search criteria
    '----------------------------------------------------------------------------
    Friend Shared Function LookupDataTableFromTable(
        ByVal dtTable As clsDtPosSaleNotesTemplates,
        ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSaleNotesTemplates

        ' Same criteria translation as LookupDataRowFromTable, but it returns all matches in a new
        ' table rather than the first row.
        Using [to] = New TraceObject()

            ' Setup criteria string list
            Dim lstrCriteria As New List(Of String)

            ' With no parameters the joined filter is an empty string, and Select then returns
            ' every row, so the whole table is copied.
            Try
                ' Strongly-typed rows array
                Dim ardrFiltered As clsDrPosSaleNotesTemplates() = Nothing
                Dim drFiltered As clsDrPosSaleNotesTemplates
                ' The result is a fresh instance built by the parameterless constructor, so its
                ' schema is set up independently of dtTable.
                Dim dtFiltered As New clsDtPosSaleNotesTemplates()

                ' Iterate specified parameters
                Dim par As SqlParameter
                For Each par In aspParams
                    ' Check for prefix
                    If Not par.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    ' Check data type
                    If TypeOf par.Value Is String Then
                        ' Add like criteria to string list
                        lstrCriteria.Add(par.ParameterName.Substring(1) & " = '" & CType(par.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf par.Value Is Boolean Then
                        ' Add boolean criteria to string list
                        lstrCriteria.Add(par.ParameterName.Substring(1) & " = " & CStr(CType(par.Value, Boolean)))
                    ElseIf TypeOf par.Value Is Date Then
                        ' Add date criteria to string list
                        lstrCriteria.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, par.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", par.Value))
                    ElseIf IsNumeric(par.Value) Then
                        ' Add numeric criteria to string list
                        lstrCriteria.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, par.ParameterName.Substring(1) & " = {0}", par.Value))
                    ElseIf TypeOf par.Value Is Guid Then
                        ' Add guid criteria to string list
                        lstrCriteria.Add(par.ParameterName.Substring(1) & " = '" & par.Value.ToString() & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & par.Value.GetType.ToString & "' on field [" & par.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' Filter the rows
                ardrFiltered =
                    CType(
                        dtTable.Select(String.Join(" AND ", lstrCriteria.ToArray())),
                        clsDrPosSaleNotesTemplates())

                ' Check values found
                If Not ardrFiltered Is Nothing Then
                    ' Iterate all matching rows
                    For Each drFiltered In ardrFiltered
                        ' ImportRow copies each matching row's values and row state into the new
                        ' table; dtTable itself is left unchanged.
                        dtFiltered.ImportRow(drFiltered)
                    Next
                End If

                ' No matches yields an empty table, never Nothing, so callers can check Count
                ' directly.
                Return dtFiltered
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                ' Errors are wrapped the same way as in the single-row lookup, with this method's
                ' name.
                Throw New ApplicationException("clsDbPosSaleNotesTemplates.LookupDataTableFromTable: Error filtering data in table ""PosSaleNotesTemplates"": " & ex.Message, ex)
            End Try
        End Using

    End Function

#End Region

    '------------------------------------------------------------------------------
    '>>>>> Specialized parameter methods
    '------------------------------------------------------------------------------
#Region "Specialized parameter methods"

    '----------------------------------------------------------------------------
    '   ParamSaleNotesTemplateID: creates an integer (INT) SQL parameter for the SaleNotesTemplateID field
    '----------------------------------------------------------------------------
    Friend Shared Function ParamSaleNotesTemplateID(
        ByVal intSaleNotesTemplateID As Integer) As SqlParameter

        ' The "@" + column name matches what the custom Delete overloads and the lookup methods
        ' need to derive the column from the parameter.
        Return New SqlParameter() With {
            .ParameterName = "@SaleNotesTemplateID",
            .SqlDbType = SqlDbType.Int,
            .Value = intSaleNotesTemplateID}

    End Function

    '----------------------------------------------------------------------------
    '   ParamSaleNotesTemplateText: creates an nvarchar SQL parameter for the SaleNotesTemplateText field
    '----------------------------------------------------------------------------
    Friend Shared Function ParamSaleNotesTemplateText(
        ByVal strSaleNotesTemplateText As String) As SqlParameter

        ' No Size is set, so for execution the provider infers the length from the value.
        Return New SqlParameter() With {
            .ParameterName = "@SaleNotesTemplateText",
            .SqlDbType = SqlDbType.NVarChar,
            .Value = strSaleNotesTemplateText}

    End Function

    '----------------------------------------------------------------------------
    '   LikeParamSaleNotesTemplateText: creates a case-insensitive nvarchar SQL parameter for the SaleNotesTemplateText field
    '----------------------------------------------------------------------------
    Friend Shared Function LikeParamSaleNotesTemplateText(
        ByVal strSaleNotesTemplateText As String) As SqlParameter

        ' The text is wrapped in % so it matches anywhere in a SQL LIKE, and its own [, % and _
        ' are bracketed so they match literally. "[" is escaped first so the brackets added for %
        ' and _ are not escaped again; for example "50%_off" becomes "%50[%][_]off%". A Nothing
        ' argument throws on Replace.
        Return New SqlParameter() With {
            .ParameterName = "@SaleNotesTemplateText",
            .SqlDbType = SqlDbType.NVarChar,
            .Value = "%" & strSaleNotesTemplateText.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}

    End Function

#End Region

    Partial Public Class clsDtPosSaleNotesTemplates
        Inherits TypedTableBase(Of clsDrPosSaleNotesTemplates)

        '---------------------------------------------------------------------------
        '>>>>> Class members
        '---------------------------------------------------------------------------
        '   Column members
        '---------------------------------------------------------------------------
        Private m_dcSaleNotesTemplateID As DataColumn
        ''' <summary>
        ''' The Column properties return these fields directly, so they hold Nothing until the
        ''' table's initialization assigns them.
        ''' </summary>
        Private m_dcSaleNotesTemplateText As DataColumn

        '---------------------------------------------------------------------------
        '   Constructor(s)
        '---------------------------------------------------------------------------
        Public Sub New()
            MyBase.New()
            ' The table name is fixed to the database table name used by the SQL above.
            Me.TableName = "PosSaleNotesTemplates"
            ' BeginInit and EndInit bracket InitClass so the column setup is applied as one
            ' initialization batch.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings from another table, not its columns or rows.
        ''' table.DataSet must not be Nothing, because each comparison below reads from it.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            ' CaseSensitive, Locale and Namespace are copied only when they differ from the owning
            ' DataSet's values, so otherwise they keep following whatever DataSet this table
            ' joins.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base constructor restores schema and data from the serialized stream; InitVars is
        ''' then needed so the column fields point at the restored columns.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        '---------------------------------------------------------------------------
        '   Public access properties
        '---------------------------------------------------------------------------
        Public ReadOnly Property SaleNotesTemplateIDColumn As DataColumn
            Get
                ' Returns the field as is, so it is Nothing until initialization has run.
                Return Me.m_dcSaleNotesTemplateID
            End Get
        End Property

        Public ReadOnly Property SaleNotesTemplateTextColumn As DataColumn
            Get
                Return Me.m_dcSaleNotesTemplateText
            End Get
        End Property

        '---------------------------------------------------------------------------
        '   Row property
        '---------------------------------------------------------------------------
        Public ReadOnly Property Count As Integer
            Get
                ' Mirrors Rows.Count, including rows marked as deleted that have not yet been
                ' accepted.
                Return Me.Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPosSaleNotesTemplates
            Get
                ' Indexes into Rows and casts to the typed row; an index outside 0 to Count - 1
                ' throws from the row collection.
                Return CType(Me.Rows(index), clsDrPosSaleNotesTemplates)
            End Get
        End Property

        '---------------------------------------------------------------------------
        '   Event members
        '---------------------------------------------------------------------------
        Public Event PosSaleNotesTemplatesRowChanging As clsDtPosSaleNotesTemplates.PosSaleNotesTemplatesRowChangeEventHandler

        Public Event PosSaleNotesTemplatesRowChanged As clsDtPosSaleNotesTemplates.PosSaleNotesTemplatesRowChangeEventHandler

        Public Event PosSaleNotesTemplatesRowDeleting As clsDtPosSaleNotesTemplates.PosSaleNotesTemplatesRowChangeEventHandler

    End Class

End Class
