' Defines database and in-memory access for the TransactionState table: a parameterised DELETE,
' filtering of a typed table that is already loaded, and helpers that build correctly named
' SqlParameters. The same parameter array drives everything, because each parameter name without
' its leading '@' must equal a column name. Delete turns that into a SQL WHERE clause with bound
' values. The two lookups turn it into a DataTable.Select filter string with the values written
' inline. The nested typed table, row and event-args classes give strongly typed access to the
' three columns and to row change notifications.
Imports System.Data.SqlClient
Imports System.Globalization

Partial Public NotInheritable Class clsDbTransactionState

    ''' <summary>
    ''' Runs on the caller's connection and transaction, so the caller controls commit or rollback.
    ''' Each parameter adds one equality test, joined with AND; with no parameters there is no WHERE
    ''' clause and every row in the table is deleted.
    ''' </summary>
    Friend Shared Sub Delete(scConnection As SqlConnection,
        stTransaction As SqlTransaction,
        ParamArray aspParams() As SqlParameter)
        Using obTrace As New TraceObject()
            Try
                Dim strSql As String, spParam As SqlParameter
                Dim lstWhere As New List(Of String)

                strSql = "DELETE FROM [TransactionState]"

                For Each spParam In aspParams
                    ' The column name is taken from the parameter name, so a name without '@'
                    ' could not be mapped to a column and is refused before any SQL is sent.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name, so "@fldTransactionStateID"
                    ' gives "[fldTransactionStateID] = @fldTransactionStateID". Only the name goes
                    ' into the SQL text; the value stays a bound parameter.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The same SqlParameter objects are attached to this command, so their names
                    ' must match the placeholders built above.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                obTrace.Exception(ex)
                Throw
            Catch ex As Exception
                obTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Delete: Error deleting data from table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Sub ' Delete

    ''' <summary>
    ''' Filters rows already held in dtTable, with no database round trip, and returns the first
    ''' match or Nothing. The row order of Select decides which row counts as first when several
    ''' match.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(
                               dtTable As clsDtTransactionState,
                               ParamArray aspParams() As SqlParameter) As clsDrTransactionState

        Using obTrace As New TraceObject()
            Dim lstWhere As New List(Of String)

            Try
                Dim spParam As SqlParameter
                Dim arrdrRowCollection() As clsDrTransactionState

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The String test has to come before IsNumeric, because IsNumeric("42") is
                    ' True; if the order were swapped, a numeric-looking string would be written
                    ' unquoted and compared as a number. Single quotes are doubled, so the value
                    ' it's becomes fldTransactionStateDescription = 'it''s'.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' CStr of a Boolean gives "True" or "False", which the DataTable
                        ' expression parser reads as Boolean literals.
                        lstWhere.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is Date Then
                        ' DataTable expressions take dates between # signs in month/day/year
                        ' order, and the invariant culture keeps the separators fixed whatever the
                        ' thread culture is.
                        lstWhere.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat,
                                                  spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#",
                                                  spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' The invariant number format always writes '.' as the decimal separator,
                        ' which the expression parser requires; for example 2.5 stays "2.5" and
                        ' does not become "2,5".
                        lstWhere.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat,
                                                  spParam.ParameterName.Substring(1) & " = {0}",
                                                  spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        ' A Guid is compared as its quoted string form.
                        lstWhere.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        ' This branch also catches DBNull values and any type not listed above, so
                        ' such a parameter makes the whole lookup fail and not just be skipped.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' With no parameters the filter is an empty string, and Select then returns every
                ' row, so the first row of the table is returned.
                arrdrRowCollection = dtTable.Select(String.Join(" AND ", lstWhere.ToArray))
                If arrdrRowCollection Is Nothing OrElse arrdrRowCollection.Length = 0 Then Return Nothing

                Return arrdrRowCollection(0)
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                obTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.LookupDataRowFromTable: Error filtering data in table ""TransactionState"": " & ex.Message, ex)
            End Try
        End Using
    End Function ' LookupDataRowFromTable

    ''' <summary>
    ''' Builds the same filter as LookupDataRowFromTable but copies every matching row into a new,
    ''' separate table. The source table is left unchanged, and an empty table is returned when
    ''' nothing matches.
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(
                               dtTable As clsDtTransactionState,
                               ParamArray aspParams() As SqlParameter) _
                           As clsDtTransactionState

        Using obTrace As New TraceObject()
            Dim lstWhere As New List(Of String)
            Dim spParam As SqlParameter
            Dim arrdrRowCollection() As clsDrTransactionState,
                drRowSet As clsDrTransactionState,
                dtResults As clsDtTransactionState

            Try
                ' The result is created before filtering, so a run with no matches still returns
                ' an empty typed table and not Nothing.
                dtResults = New clsDtTransactionState

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        lstWhere.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is Date Then
                        lstWhere.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat,
                                                  spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#",
                                                  spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        lstWhere.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat,
                                                  spParam.ParameterName.Substring(1) & " = {0}",
                                                  spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        lstWhere.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                arrdrRowCollection = dtTable.Select(String.Join(" AND ", lstWhere.ToArray))
                If arrdrRowCollection IsNot Nothing Then
                    For Each drRowSet In arrdrRowCollection
                        ' ImportRow copies the values and row state into dtResults; the rows
                        ' returned are the new rows of that table, not the rows of dtTable.
                        dtResults.ImportRow(drRowSet)
                    Next
                End If
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                obTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.LookupDataTableFromTable: Error filtering data in table ""TransactionState"": " & ex.Message, ex)
            End Try

            Return dtResults
        End Using
    End Function ' LookupDataTableFromTable

#Region "Parameter Shorthand"
    ''' <summary>
    ''' Each shorthand sets the '@'-prefixed name that Delete and the lookups turn back into a
    ''' column name, and the SQL type of that column.
    ''' </summary>
    Friend Shared Function ParamfldTransactionStateID(lngfldTransactionStateID As Long) As SqlParameter

        Return New SqlParameter With {.ParameterName = "@fldTransactionStateID",
            .SqlDbType = SqlDbType.BigInt,
            .Value = lngfldTransactionStateID}
    End Function ' Shorthand for @fldTransactionStateID 

    Friend Shared Function ParamfldTransactionStateDescription(strfldTransactionStateDescription As String) As SqlParameter

        Return New SqlParameter With {.ParameterName = "@fldTransactionStateDescription",
            .SqlDbType = SqlDbType.VarChar,
            .Value = strfldTransactionStateDescription}
    End Function ' Shorthand for @fldTransactionStateDescription 

    ''' <summary>
    ''' Wraps the value for a substring LIKE match. '[' is escaped first, because the later
    ''' replacements add brackets of their own that must not be escaped again; for example 50%_off
    ''' becomes %50[%][_]off%. It shares its parameter name with the equality shorthand.
    ''' </summary>
    Friend Shared Function LikeParamfldTransactionStateDescription(strfldTransactionStateDescription As String) As SqlParameter

        Return New SqlParameter With {.ParameterName = "@fldTransactionStateDescription",
            .SqlDbType = SqlDbType.VarChar,
            .Value = "%" & strfldTransactionStateDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function ' Shorthand for @fldTransactionStateDescription 

    Friend Shared Function ParamfldTransactionStateActive(blnfldTransactionStateActive As Boolean) As SqlParameter

        Return New SqlParameter With {.ParameterName = "@fldTransactionStateActive",
            .SqlDbType = SqlDbType.Bit,
            .Value = blnfldTransactionStateActive}
    End Function ' Shorthand for @fldTransactionStateActive 
#End Region ' Parameter Shorthand 

    ''' <summary>Typed DataTable for table "TransactionState"</summary>
    Public Class clsDtTransactionState
        Inherits Global.System.Data.TypedTableBase(Of clsDrTransactionState)

        ''' <summary>
        ''' These fields are filled by InitClass for a new table and by InitVars for a cloned or
        ''' deserialised one, and the typed column properties return them.
        ''' </summary>
        Private m_dcfldTransactionStateID As Global.System.Data.DataColumn
        Private m_dcfldTransactionStateDescription As Global.System.Data.DataColumn
        Private m_dcfldTransactionStateActive As Global.System.Data.DataColumn

        ''' <summary>
        ''' BeginInit and EndInit wrap the column setup so the schema is applied as one
        ''' initialisation step.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "TransactionState"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies CaseSensitive, Locale and Namespace only where they differ from the owning
        ''' DataSet, so values the table inherits stay inherited. The source table must belong to a
        ''' DataSet, because its DataSet properties are read without a check.
        ''' </summary>
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString = table.DataSet.Locale.ToString) = False Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace = table.DataSet.Namespace) = False Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base class restores the columns from serialized data, so InitVars only has to look
        ''' them up again by name.
        ''' </summary>
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property fldTransactionStateIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldTransactionStateID
            End Get
        End Property

        Public ReadOnly Property fldTransactionStateDescriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldTransactionStateDescription
            End Get
        End Property

        Public ReadOnly Property fldTransactionStateActiveColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldTransactionStateActive
            End Get
        End Property

        ''' <summary>
        ''' Row count that includes rows marked as deleted but not yet accepted, since it reads
        ''' Rows.Count directly.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrTransactionState
            Get
                Return CType(Me.Rows(index), clsDrTransactionState)
            End Get
        End Property

        Public Event TransactionStateRowChanging As TransactionStateRowChangeEventHandler

        Public Event TransactionStateRowChanged As TransactionStateRowChangeEventHandler

        Public Event TransactionStateRowDeleting As TransactionStateRowChangeEventHandler

        Public Event TransactionStateRowDeleted As TransactionStateRowChangeEventHandler

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Overloads Sub AddTransactionStateRow(ByVal row As clsDrTransactionState)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' The values must be in column order (ID, description, active), because ItemArray assigns
        ''' them by position to the columns InitClass added. All three columns reject DBNull, so a
        ''' Nothing description fails at Rows.Add.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Overloads Function AddTransactionStateRow(ByVal fldTransactionStateID As Long, ByVal fldTransactionStateDescription As String, ByVal fldTransactionStateActive As Boolean) As clsDrTransactionState
            Dim rowTransactionStateRow As clsDrTransactionState = CType(Me.NewRow, clsDrTransactionState)
            Dim columnValuesArray() As Object = New Object() {fldTransactionStateID, fldTransactionStateDescription, fldTransactionStateActive}
            rowTransactionStateRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowTransactionStateRow)
            Return rowTransactionStateRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            ' After the base clone, InitVars points the typed column fields at the clone's own
            ' columns, so the typed accessors read the clone's data.
            Dim cln As clsDtTransactionState = CType(MyBase.Clone, clsDtTransactionState)
            cln.InitVars()
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            ' Called by the DataTable infrastructure, for example during Clone, so that copies are
            ' of this typed class and not a plain DataTable.
            Return New clsDtTransactionState()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Friend Sub InitVars()
            ' Columns are found by name, so these names must match the ones InitClass uses to
            ' create them.
            Me.m_dcfldTransactionStateID = MyBase.Columns(FieldNamefldTransactionStateID)
            Me.m_dcfldTransactionStateDescription = MyBase.Columns(FieldNamefldTransactionStateDescription)
            Me.m_dcfldTransactionStateActive = MyBase.Columns(FieldNamefldTransactionStateActive)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Private Sub InitClass()
            ' All three columns are set to AllowDBNull = False, so the typed row getters can cast
            ' directly without checking for DBNull.
            Me.m_dcfldTransactionStateID = New Global.System.Data.DataColumn(FieldNamefldTransactionStateID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionStateID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldTransactionStateID)
            Me.m_dcfldTransactionStateDescription = New Global.System.Data.DataColumn(FieldNamefldTransactionStateDescription, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionStateDescription.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldTransactionStateDescription)
            Me.m_dcfldTransactionStateActive = New Global.System.Data.DataColumn(FieldNamefldTransactionStateActive, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldTransactionStateActive.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcfldTransactionStateActive)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Function NewTransactionStateRow() As clsDrTransactionState
            Return CType(Me.NewRow, clsDrTransactionState)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            ' Called by NewRow, so that every row this table creates, including those from
            ' AddTransactionStateRow and NewTransactionStateRow, is a clsDrTransactionState.
            Return New clsDrTransactionState(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(clsDrTransactionState)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' The base handler runs first, and the typed event is raised only when a handler is
            ' attached. TransactionStateRowChangedEvent is the hidden backing field Visual Basic
            ' creates for the event. The other three overrides follow the same pattern.
            MyBase.OnRowChanged(e)
            If (Not (Me.TransactionStateRowChangedEvent) Is Nothing) Then
                RaiseEvent TransactionStateRowChanged(Me, New clsDtTransactionStateRowChangeEventArgs(CType(e.Row, clsDrTransactionState), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.TransactionStateRowChangingEvent) Is Nothing) Then
                RaiseEvent TransactionStateRowChanging(Me, New clsDtTransactionStateRowChangeEventArgs(CType(e.Row, clsDrTransactionState), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.TransactionStateRowDeletedEvent) Is Nothing) Then
                RaiseEvent TransactionStateRowDeleted(Me, New clsDtTransactionStateRowChangeEventArgs(CType(e.Row, clsDrTransactionState), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.TransactionStateRowDeletingEvent) Is Nothing) Then
                RaiseEvent TransactionStateRowDeleting(Me, New clsDtTransactionStateRowChangeEventArgs(CType(e.Row, clsDrTransactionState), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
        Public Sub RemoveTransactionStateRow(ByVal row As clsDrTransactionState)
            ' Rows.Remove detaches the row at once rather than marking it deleted, so it will not
            ' be sent to the database as a delete.
            Me.Rows.Remove(row)
        End Sub

        Public Delegate Sub TransactionStateRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtTransactionStateRowChangeEventArgs)

    End Class

    ''' <summary>
    ''' Typed row whose properties read and write through the owning table's column objects.
    ''' </summary>
    Public Class clsDrTransactionState
        Inherits Global.System.Data.DataRow

        Private m_dtTransactionState As clsDtTransactionState

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' The owning table is cached as the typed class so the properties can reach its column
            ' fields; a builder from any other table type would fail this cast.
            Me.m_dtTransactionState = CType(MyBase.Table, clsDtTransactionState)
        End Sub

        Public Property fldTransactionStateID() As Long
            Get
                ' The getter casts the stored value directly; the column disallows DBNull, so a
                ' stored row always holds a Long.
                Return CType(Me(Me.m_dtTransactionState.fldTransactionStateIDColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtTransactionState.fldTransactionStateIDColumn) = value
            End Set
        End Property

        Public Property fldTransactionStateDescription() As String
            Get
                Return CType(Me(Me.m_dtTransactionState.fldTransactionStateDescriptionColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtTransactionState.fldTransactionStateDescriptionColumn) = value
            End Set
        End Property

        Public Property fldTransactionStateActive() As Boolean
            Get
                Return CType(Me(Me.m_dtTransactionState.fldTransactionStateActiveColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtTransactionState.fldTransactionStateActiveColumn) = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Carries the typed row and the DataRowAction for the four typed row events.
    ''' </summary>
    Public Class clsDtTransactionStateRowChangeEventArgs
        Inherits Global.System.EventArgs

        Private eventRow As clsDrTransactionState
        Private eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As clsDrTransactionState, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrTransactionState
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property

    End Class

End Class ' clsDbTransactionState
