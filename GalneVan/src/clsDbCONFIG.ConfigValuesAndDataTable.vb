' Reads and writes key/value rows in a SQL Server table named Config, and defines a typed
' DataTable, DataRow and event-args trio for the same three columns. The shared methods either
' borrow a caller's open connection (one reader also takes its transaction) or open and close
' their own from g_strConnectionString. GetValue with a default and SetValue with a connection
' both fall back to an INSERT when no row matches. Errors other than thread aborts are rethrown as
' ApplicationException with the original as inner exception. The typed table keeps its columns in
' fields that InitClass creates and InitVars re-binds by name, and each row caches its owning
' table to reach them.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCONFIG
    ''' <summary>
    ''' Runs on the caller's already open connection with no transaction attached. A matched row
    ''' with a non-null value returns that value. A matched row whose value is NULL returns
    ''' strDefault without writing anything. Example: key "A" absent and default "5" inserts ("A",
    ''' "5") and returns "5", and a later call finds the row and returns "5" from it.
    ''' </summary>
    Friend Shared Function GetValue(ByVal scConnection As SqlClient.SqlConnection, ByVal strKey As String, ByVal strDefault As String) As String
        Dim sReturnValue As String = Nothing
        Dim bFound As Boolean = False
        Dim strSQL As String

        Try
            strSQL = "SELECT [fldConfigValue] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
            Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                cmdSelect.Parameters.AddWithValue("@fldConfigKey", strKey)
                Using drReader As SqlClient.SqlDataReader = cmdSelect.ExecuteReader
                    ' Only the first row is read, so if several rows share the key the others are
                    ' ignored and bFound is still set.
                    If drReader.Read Then
                        bFound = True
                        ' A stored NULL is left in place, so every later call for this key also
                        ' returns whatever default that call passes.
                        If drReader.IsDBNull(0) Then
                            sReturnValue = strDefault
                        Else
                            sReturnValue = CStr(drReader(0))
                        End If
                    End If
                    drReader.Close()
                End Using
            End Using

            ' bFound False here means no row matched the key. The default is written before it is
            ' returned.
            If Not bFound Then
                strSQL = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"
                Using cmdInsert As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmdInsert.Parameters.AddWithValue("@fldConfigKey", strKey)
                    cmdInsert.Parameters.AddWithValue("@fldConfigValue", strDefault)
                    cmdInsert.ExecuteNonQuery()
                    sReturnValue = strDefault
                End Using
            End If

        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbConfig.GetValue: Error retrieving data from table ""Config"": " & ex.Message, ex)
        End Try

        Return sReturnValue
    End Function

    ''' <summary>
    ''' Reads through stTransaction, so it can be used on a connection that has a pending
    ''' transaction and it sees that transaction's own uncommitted rows. Unlike the overload above
    ''' it never inserts: no row and a NULL value both return Nothing, and a non-null value is
    ''' converted to String when assigned to the return value.
    ''' </summary>
    Friend Shared Function GetValue(ByVal scConnection As SqlClient.SqlConnection, _
                                       ByVal stTransaction As SqlClient.SqlTransaction, _
                                       ByVal strKey As String) As String
        'Return a configuration value
        Using T As New TraceObject
            Try
                Dim strSQL As String
                Dim Result As Object

                strSQL = "SELECT [fldConfigValue] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strKey)
                    Result = scCommand.ExecuteScalar
                End Using
                If Result Is Nothing OrElse TypeOf Result Is DBNull Then
                    GetValue = Nothing
                Else
                    GetValue = Result
                End If

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw
            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetValue: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Opens its own connection and loads every row into a new dictionary keyed by the upper-cased
    ''' key, so callers must look up with upper-case keys. Keys that differ only in case, such as
    ''' "Port" and "PORT", collide: the second Add throws ArgumentException, which is wrapped below,
    ''' and no dictionary is returned.
    ''' </summary>
    Friend Shared Function GetDictionary() As Dictionary(Of String, String)
        Dim Result As New Dictionary(Of String, String)

        Try
            Dim strSQL As String
            strSQL = "SELECT [fldConfigKey], [fldConfigValue] FROM [Config]"

            Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)
                sqlConn.Open()

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, sqlConn)

                    Using drReader As SqlClient.SqlDataReader = cmdSelect.ExecuteReader
                        While drReader.Read
                            ' NULL values become Nothing in the dictionary. A NULL key would make
                            ' CStr throw and end the whole load.
                            Result.Add(CStr(drReader(0)).ToUpper, If(drReader.IsDBNull(1), Nothing, CStr(drReader(1))))
                        End While
                        drReader.Close()
                    End Using
                End Using
                sqlConn.Close()
            End Using

        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Opens its own connection and runs only an UPDATE. If no row has the key, zero rows change,
    ''' nothing is inserted and no error is raised. Use the connection overload below when a missing
    ''' key should be created.
    ''' </summary>
    Friend Shared Sub SetValue(ByVal strKey As String, ByVal strValue As String)

        Using T As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "UPDATE [Config] SET [fldConfigValue] = @fldConfigValue WHERE [fldConfigKey] = @fldConfigKey"
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()

                    Using sqlCmd As New SqlCommand(strSQL, sqlConn)
                        ' Limits the UPDATE to 5 seconds, down from the 30-second default, so a
                        ' blocked row fails fast into the wrapped exception.
                        sqlCmd.CommandTimeout = 5

                        ' The key and value go as VarChar parameters. The AddWithValue calls
                        ' elsewhere let the provider infer the type from the .NET String instead.
                        sqlCmd.Parameters.Add("@fldConfigKey", Data.SqlDbType.VarChar).Value = strKey
                        sqlCmd.Parameters.Add("@fldConfigValue", Data.SqlDbType.VarChar).Value = strValue
                        sqlCmd.ExecuteNonQuery()
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw
            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbConfig.SetValue: Error updating record in table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Upsert on the caller's open connection with no transaction attached: an UPDATE first, then
    ''' an INSERT only when the UPDATE reported zero rows. Example: key absent gives 0 rows, so one
    ''' row is inserted. Key present twice gives 2 rows, both are updated and nothing is inserted.
    ''' </summary>
    Friend Shared Sub SetValue(ByVal scConnection As SqlClient.SqlConnection, _
                               ByVal strKey As String, _
                               ByVal strValue As String)

        Using T As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "UPDATE [Config] SET [fldConfigValue] = @fldConfigValue WHERE [fldConfigKey] = @fldConfigKey"
                Dim intRows As Integer
                Using sqlCmd As New SqlCommand(strSQL, scConnection)
                    sqlCmd.CommandTimeout = 5
                    sqlCmd.Parameters.Add("@fldConfigKey", Data.SqlDbType.VarChar).Value = strKey
                    sqlCmd.Parameters.Add("@fldConfigValue", Data.SqlDbType.VarChar).Value = strValue
                    intRows = sqlCmd.ExecuteNonQuery()
                End Using

                ' ExecuteNonQuery returns the affected row count, so zero is the only case treated
                ' as a missing key.
                If intRows = 0 Then
                    strSQL = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"
                    Using cmdInsert As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmdInsert.Parameters.AddWithValue("@fldConfigKey", strKey)
                        cmdInsert.Parameters.AddWithValue("@fldConfigValue", strValue)
                        cmdInsert.ExecuteNonQuery()
                    End Using
                End If
            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw
            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbConfig.SetValue: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Opens its own connection and inserts without checking whether the key already exists. The
    ''' Finally block disposes the connection even when Open or the insert throws. Exceptions here
    ''' propagate unwrapped, unlike the other members.
    ''' </summary>
    Friend Shared Sub InsertValue(ByVal strKey As String, ByVal strValue As String)
        Dim scConnection As New SqlClient.SqlConnection(g_strConnectionString)

        Try
            scConnection.Open()

            Dim strSQL = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"
            Using cmdInsert As New SqlClient.SqlCommand(strSQL, scConnection)
                cmdInsert.Parameters.AddWithValue("@fldConfigKey", strKey)
                cmdInsert.Parameters.AddWithValue("@fldConfigValue", strValue)
                cmdInsert.ExecuteNonQuery()
            End Using
            scConnection.Close()

        Finally
            If scConnection IsNot Nothing Then
                scConnection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Inserts on the caller's open connection without a transaction or an existence check. The
    ''' connection stays open and owned by the caller, and exceptions propagate unwrapped.
    ''' </summary>
    Friend Shared Sub InsertValue(ByVal scConnection As SqlClient.SqlConnection, _
                                  ByVal strKey As String, ByVal strValue As String)
        Dim strSQL As String = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"
        Using cmdInsert As New SqlClient.SqlCommand(strSQL, scConnection)
            cmdInsert.Parameters.AddWithValue("@fldConfigKey", strKey)
            cmdInsert.Parameters.AddWithValue("@fldConfigValue", strValue)
            cmdInsert.ExecuteNonQuery()
        End Using
    End Sub

    Partial Public Class clsDtCONFIG
        Inherits Global.System.Data.TypedTableBase(Of clsDrCONFIG)

        ''' <summary>
        ''' Builds the schema inside BeginInit and EndInit so column setup is applied as one
        ''' initialization.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "CONFIG"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings from an existing table. CaseSensitive, Locale and
        ''' Namespace are taken only where they differ from the source's DataSet, so table.DataSet
        ''' must not be Nothing. No columns are created here and InitVars is not called, so the
        ''' column fields stay unset.
        ''' </summary>
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New()
            Me.TableName = table.TableName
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
        ''' The base constructor restores the serialized columns, and InitVars then binds the column
        ''' fields to them by name.
        ''' </summary>
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property fldConfigKeyColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldConfigKey
            End Get
        End Property

        Public ReadOnly Property fldConfigValueColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcfldConfigValue
            End Get
        End Property

        Public ReadOnly Property ConfigDescriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.m_dcConfigDescription
            End Get
        End Property

        <DebuggerNonUserCodeAttribute()> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The cast succeeds because NewRowFromBuilder makes every row of this table a clsDrCONFIG.
        ''' An out-of-range index throws from Rows.
        ''' </summary>
        <DebuggerNonUserCodeAttribute()> _
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrCONFIG
            Get
                Return CType(Me.Rows(index), clsDrCONFIG)
            End Get
        End Property

        <DebuggerNonUserCodeAttribute()> _
        Public Overloads Sub AddCONFIGRow(ByVal row As clsDrCONFIG)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' The array order must match the column order set in InitClass: key, value, description.
        ''' The row is added at once, so the non-null rule on the key applies here.
        ''' </summary>
        <DebuggerNonUserCodeAttribute()> _
        Public Overloads Function AddCONFIGRow(ByVal fldConfigKey As String, ByVal fldConfigValue As String, ByVal ConfigDescription As String) As clsDrCONFIG
            Dim rowCONFIGRow As clsDrCONFIG = CType(Me.NewRow, clsDrCONFIG)
            Dim columnValuesArray() As Object = New Object() {fldConfigKey, fldConfigValue, ConfigDescription}
            rowCONFIGRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowCONFIGRow)
            Return rowCONFIGRow
        End Function

        ''' <summary>
        ''' The base Clone produces its copy through CreateInstance. InitVars then re-points the
        ''' column fields at the clone's own columns rather than the source table's.
        ''' </summary>
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As clsDtCONFIG = CType(MyBase.Clone, clsDtCONFIG)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets the base Clone and copy operations produce this typed class instead of a plain
        ''' DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New clsDtCONFIG()
        End Function

        ''' <summary>
        ''' Looks columns up by name. A missing name leaves the matching field Nothing, and the
        ''' typed accessors then fail.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcfldConfigKey = MyBase.Columns(FieldNamefldConfigKey)
            Me.m_dcfldConfigValue = MyBase.Columns(FieldNamefldConfigValue)
            Me.m_dcConfigDescription = MyBase.Columns(FieldNameConfigDescription)
        End Sub

        ''' <summary>
        ''' Only the key column rejects DBNull. Value and description may be NULL, which is why only
        ''' their rows have Is…Null and Set…Null helpers.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcfldConfigKey = New System.Data.DataColumn(FieldNamefldConfigKey, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldConfigKey.AllowDBNull = False
            Me.Columns.Add(Me.m_dcfldConfigKey)
            Me.m_dcfldConfigValue = New System.Data.DataColumn(FieldNamefldConfigValue, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldConfigValue.AllowDBNull = True
            Me.Columns.Add(Me.m_dcfldConfigValue)
            Me.m_dcConfigDescription = New System.Data.DataColumn(FieldNameConfigDescription, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcConfigDescription.AllowDBNull = True
            Me.Columns.Add(Me.m_dcConfigDescription)
        End Sub

        Public Function NewCONFIGRow() As clsDrCONFIG
            Return CType(Me.NewRow, clsDrCONFIG)
        End Function

        ''' <summary>
        ''' Every row this table creates is a clsDrCONFIG, which makes the casts in Item,
        ''' NewCONFIGRow and the event overrides valid.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As Global.System.Data.DataRow
            Return New clsDrCONFIG(builder)
        End Function

        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(clsDrCONFIG)
        End Function

        ''' <summary>
        ''' Each of these four overrides calls the base first and then raises the typed event only
        ''' when a handler is attached, wrapping the row and its DataRowAction.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.CONFIGRowChangedEvent) Is Nothing) Then
                RaiseEvent CONFIGRowChanged(Me, New clsDtCONFIGRowChangeEventArgs(CType(e.Row, clsDrCONFIG), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.CONFIGRowChangingEvent) Is Nothing) Then
                RaiseEvent CONFIGRowChanging(Me, New clsDtCONFIGRowChangeEventArgs(CType(e.Row, clsDrCONFIG), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.CONFIGRowDeletedEvent) Is Nothing) Then
                RaiseEvent CONFIGRowDeleted(Me, New clsDtCONFIGRowChangeEventArgs(CType(e.Row, clsDrCONFIG), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.CONFIGRowDeletingEvent) Is Nothing) Then
                RaiseEvent CONFIGRowDeleting(Me, New clsDtCONFIGRowChangeEventArgs(CType(e.Row, clsDrCONFIG), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove detaches the row outright instead of marking it Deleted as DataRow.Delete
        ''' does, so the removal is not tracked as a pending deletion.
        ''' </summary>
        Public Sub RemoveCONFIGRow(ByVal row As clsDrCONFIG)
            Me.Rows.Remove(row)
        End Sub

        Public Delegate Sub CONFIGRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtCONFIGRowChangeEventArgs)
    End Class

    ''' <summary>
    ''' Typed row whose accessors go through the column fields of the owning clsDtCONFIG, cached
    ''' once in the constructor.
    ''' </summary>
    Public Class clsDrCONFIG
        Inherits Global.System.Data.DataRow

        Private m_dtCONFIG As clsDtCONFIG

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtCONFIG = CType(Me.Table, clsDtCONFIG)
        End Sub

        Public Property fldConfigKey() As String
            Get
                ' There is no DBNull handling here, since the key column is declared non-null.
                Return CType(Me(Me.m_dtCONFIG.fldConfigKeyColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCONFIG.fldConfigKeyColumn) = value
            End Set
        End Property

        Public Property fldConfigValue() As String
            Get
                ' A DBNull value makes the String cast fail, and that failure is rethrown as
                ' StrongTypingException. Call IsfldConfigValueNull first to avoid it.
                Try
                    Return CType(Me(Me.m_dtCONFIG.fldConfigValueColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldConfigValue' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCONFIG.fldConfigValueColumn) = value
            End Set
        End Property

        Public Function IsfldConfigValueNull() As Boolean
            Return Me.IsNull(Me.m_dtCONFIG.fldConfigValueColumn)
        End Function

        ''' <summary>
        ''' Stores DBNull explicitly, which the value column allows because AllowDBNull is True.
        ''' </summary>
        Public Sub SetfldConfigValueNull()
            Me(Me.m_dtCONFIG.fldConfigValueColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property ConfigDescription() As String
            Get
                ' Same DBNull handling as fldConfigValue. Check IsConfigDescriptionNull before
                ' reading.
                Try
                    Return CType(Me(Me.m_dtCONFIG.ConfigDescriptionColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ConfigDescription' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtCONFIG.ConfigDescriptionColumn) = value
            End Set
        End Property

        Public Function IsConfigDescriptionNull() As Boolean
            Return Me.IsNull(Me.m_dtCONFIG.ConfigDescriptionColumn)
        End Function

        Public Sub SetConfigDescriptionNull()
            Me(Me.m_dtCONFIG.ConfigDescriptionColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Immutable pair of a typed row and its DataRowAction, filled by the table's four row-event
    ''' overrides.
    ''' </summary>
    Public Class clsDtCONFIGRowChangeEventArgs
        Inherits Global.System.EventArgs

        Private eventRow As clsDrCONFIG

        Private eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As clsDrCONFIG, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrCONFIG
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
End Class
