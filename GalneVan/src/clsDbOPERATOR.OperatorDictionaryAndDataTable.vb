' Loads operator codes and names from the Operator table into an in-memory lookup. It also defines
' a strongly typed DataTable, DataRow and row-change event argument for the ten-column OPERATOR
' schema. The table builds its columns once and caches each DataColumn in a field. The row type
' reads and writes every value through those cached columns, so the table's fields must be set
' before any row accessor runs: InitClass sets them on construction, and InitVars sets them after
' cloning or deserialization. Row events from the base table are raised again as typed events that
' carry the typed row and its DataRowAction.
Imports System.Data.SqlClient
Imports System.Runtime.Serialization

Partial Public NotInheritable Class clsDbOPERATOR

    ''' <summary>
    ''' Builds a map from operator code to operator name by reading every row of the Operator table
    ''' with a forward-only reader. Nothing is filtered or sorted. The result reflects the table at
    ''' the moment of the call and is not cached between calls.
    ''' </summary>
    Friend Shared Function GetOperatorDictionary() As Dictionary(Of Integer, String)
        Using objTrace As New TraceObject
            Dim strKey As String
            Dim dicOperatorDictionary As Dictionary(Of Integer, String)
            Dim drTables As SqlDataReader
            ' Created before the query runs, so an empty Operator table gives an empty dictionary
            ' rather than Nothing.
            dicOperatorDictionary = New Dictionary(Of Integer, String)
            Try
                ' Only the code and name columns are selected. The reader looks values up by the
                ' FieldName constants, so those constants must name the same two columns that this
                ' query selects.
                strKey = "SELECT [fldOperatorCode], [fldOperatorName] FROM [Operator]"
                Using cnnSelect As New SqlConnection(g_strConnectionString)
                    cnnSelect.Open()
                    Using cmdSelect As New SqlCommand(strKey, cnnSelect)
                        ' The reader holds the open connection until it is closed. It is closed
                        ' below, before the connection is closed.
                        drTables = cmdSelect.ExecuteReader
                        Do While drTables.Read
                            ' A duplicate operator code makes Add throw, and a null code or name
                            ' makes the conversion throw. Either one ends the read at that row,
                            ' and the general catch below traces the error and rethrows it.
                            dicOperatorDictionary.Add(CInt(drTables.Item(clsDbOPERATOR.FieldNamefldOperatorCode)), CStr(drTables.Item(clsDbOPERATOR.FieldNamefldOperatorName)))
                        Loop
                        drTables.Close()
                        drTables = Nothing
                    End Using
                    cnnSelect.Close()
                End Using
            Catch e As System.Threading.ThreadAbortException
                objTrace.Exception(e)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw
            End Try
            ' Reached only when every row was added. Any exception leaves the method through a
            ' rethrow, so callers never receive a partly filled dictionary.
            Return dicOperatorDictionary
        End Using
    End Function

    ''' <summary>
    ''' Typed table for the OPERATOR schema. Each column is held in a private field so that rows and
    ''' callers can reach a column without a name lookup.
    ''' </summary>
    Public Class clsDtOPERATOR
        Inherits TypedTableBase(Of clsDbOPERATOR.clsDrOPERATOR)

        ''' <summary>
        ''' These fields stay Nothing until InitClass or InitVars assigns them. Row accessors use
        ''' them directly.
        ''' </summary>
        Private m_dcfldOperatorCode As DataColumn
        Private m_dcfldOperatorName As DataColumn
        Private m_dcfldOperatorPassword As DataColumn
        Private m_dcfldOperatorMaster As DataColumn
        Private m_dcfldOperatorActive As DataColumn
        Private m_dcfldOperatorDomainUser As DataColumn
        Private m_dcfldOperatorMSAGraderCode As DataColumn
        Private m_dcfldOperatorDomainIdentifier As DataColumn
        Private m_dcOperatorPreviledge As DataColumn
        Private m_dcfldOperatorTimeoutMinutes As DataColumn

        ''' <summary>
        ''' Creates the columns inside BeginInit and EndInit, so the table finishes initializing
        ''' only after all ten columns exist.
        ''' </summary>
        Public Sub New()
            Me.TableName = "OPERATOR"
            Me.BeginInit()
            InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies only table-level settings from an existing table and creates no columns. The
        ''' column fields therefore stay Nothing until InitVars runs against columns that have been
        ''' added. The source table must belong to a DataSet, because each setting is compared with
        ''' the DataSet's value.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            Me.TableName = table.TableName
            ' CaseSensitive, Locale and Namespace are copied only where the source table overrides
            ' its DataSet. Otherwise this table keeps the value it inherits.
            If table.CaseSensitive <> table.DataSet.CaseSensitive Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If table.Locale.ToString() <> table.DataSet.Locale.ToString() Then
                Me.Locale = table.Locale
            End If
            If table.Namespace <> table.DataSet.Namespace Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Used when the table is deserialized. The base constructor restores the columns, and
        ''' InitVars then binds the cached fields to them by name.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            InitVars()
        End Sub

        ''' <summary>
        ''' This property and the nine like it return the cached column. Each returns Nothing if the
        ''' table was built by the Friend constructor and InitVars has not yet run.
        ''' </summary>
        Public ReadOnly Property fldOperatorCodeColumn() As DataColumn
            Get
                Return m_dcfldOperatorCode
            End Get
        End Property

        Public ReadOnly Property fldOperatorNameColumn() As DataColumn
            Get
                Return m_dcfldOperatorName
            End Get
        End Property

        Public ReadOnly Property fldOperatorPasswordColumn() As DataColumn
            Get
                Return m_dcfldOperatorPassword
            End Get
        End Property

        Public ReadOnly Property fldOperatorMasterColumn() As DataColumn
            Get
                Return m_dcfldOperatorMaster
            End Get
        End Property

        Public ReadOnly Property fldOperatorActiveColumn() As DataColumn
            Get
                Return m_dcfldOperatorActive
            End Get
        End Property

        Public ReadOnly Property fldOperatorDomainUserColumn() As DataColumn
            Get
                Return m_dcfldOperatorDomainUser
            End Get
        End Property

        Public ReadOnly Property fldOperatorMSAGraderCodeColumn() As DataColumn
            Get
                Return m_dcfldOperatorMSAGraderCode
            End Get
        End Property

        Public ReadOnly Property fldOperatorDomainIdentifierColumn() As DataColumn
            Get
                Return m_dcfldOperatorDomainIdentifier
            End Get
        End Property

        Public ReadOnly Property OperatorPreviledgeColumn() As DataColumn
            Get
                Return m_dcOperatorPreviledge
            End Get
        End Property

        Public ReadOnly Property fldOperatorTimeoutMinutesColumn() As DataColumn
            Get
                Return m_dcfldOperatorTimeoutMinutes
            End Get
        End Property

        ''' <summary>
        ''' Counts every row in the Rows collection, including rows marked as deleted but not yet
        ''' accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The cast succeeds for every row this table creates, because NewRowFromBuilder always
        ''' produces clsDrOPERATOR.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDbOPERATOR.clsDrOPERATOR
            Get
                Return CType(Me.Rows(index), clsDbOPERATOR.clsDrOPERATOR)
            End Get
        End Property

        ''' <summary>
        ''' Each typed event fires after the matching base-table event, from the On... overrides
        ''' below.
        ''' </summary>
        Public Event OPERATORRowChanging As OPERATORRowChangeEventHandler
        Public Event OPERATORRowChanged As OPERATORRowChangeEventHandler
        Public Event OPERATORRowDeleting As OPERATORRowChangeEventHandler
        Public Event OPERATORRowDeleted As OPERATORRowChangeEventHandler

        Public Overloads Sub AddOPERATORRow(ByVal row As clsDbOPERATOR.clsDrOPERATOR)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Creates a row, fills all ten columns in one step, and adds the row to the table. This
        ''' raises the changing and changed events.
        ''' </summary>
        Public Overloads Function AddOPERATORRow(ByVal fldOperatorCode As Short, ByVal fldOperatorName As String, ByVal fldOperatorPassword As String, ByVal fldOperatorMaster As Boolean, ByVal fldOperatorActive As Boolean, ByVal fldOperatorDomainUser As String, ByVal fldOperatorMSAGraderCode As String, ByVal fldOperatorDomainIdentifier As String, ByVal OperatorPreviledge As Guid, ByVal fldOperatorTimeoutMinutes As Integer) As clsDbOPERATOR.clsDrOPERATOR
            Dim rowOPERATOR As clsDbOPERATOR.clsDrOPERATOR = CType(Me.NewRow(), clsDbOPERATOR.clsDrOPERATOR)
            ' Values must follow the column order set in InitClass. Swapping two arguments of
            ' compatible types would silently store them in the wrong columns. OperatorPreviledge
            ' always receives a Guid here, so it can only be made null afterwards through
            ' SetOperatorPreviledgeNull.
            Dim columnValuesArray As Object() = New Object() {fldOperatorCode, fldOperatorName, fldOperatorPassword, fldOperatorMaster, fldOperatorActive, fldOperatorDomainUser, fldOperatorMSAGraderCode, fldOperatorDomainIdentifier, OperatorPreviledge, fldOperatorTimeoutMinutes}
            rowOPERATOR.ItemArray = columnValuesArray
            Me.Rows.Add(rowOPERATOR)
            Return rowOPERATOR
        End Function

        ''' <summary>
        ''' The base Clone creates the new table through CreateInstance. InitVars then looks the
        ''' columns up by name in the clone, so that the clone's cached fields refer to its own
        ''' column objects.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDbOPERATOR.clsDtOPERATOR = CType(MyBase.Clone(), clsDbOPERATOR.clsDtOPERATOR)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets the base class make new empty instances of this typed table, for example in Clone,
        ''' instead of a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDbOPERATOR.clsDtOPERATOR()
        End Function

        ''' <summary>
        ''' Binds the fields to columns that already exist. DataColumnCollection returns Nothing for
        ''' a missing name, so a table without one of these columns leaves that field Nothing.
        ''' </summary>
        Friend Sub InitVars()
            m_dcfldOperatorCode = Me.Columns(FieldNamefldOperatorCode)
            m_dcfldOperatorName = Me.Columns(FieldNamefldOperatorName)
            m_dcfldOperatorPassword = Me.Columns(FieldNamefldOperatorPassword)
            m_dcfldOperatorMaster = Me.Columns(FieldNamefldOperatorMaster)
            m_dcfldOperatorActive = Me.Columns(FieldNamefldOperatorActive)
            m_dcfldOperatorDomainUser = Me.Columns(FieldNamefldOperatorDomainUser)
            m_dcfldOperatorMSAGraderCode = Me.Columns(FieldNamefldOperatorMSAGraderCode)
            m_dcfldOperatorDomainIdentifier = Me.Columns(FieldNamefldOperatorDomainIdentifier)
            m_dcOperatorPreviledge = Me.Columns(FieldNameOperatorPreviledge)
            m_dcfldOperatorTimeoutMinutes = Me.Columns(FieldNamefldOperatorTimeoutMinutes)
        End Sub

        ''' <summary>
        ''' The order of these Add calls fixes each column's ordinal, and AddOPERATORRow depends on
        ''' that order. Code, name, master and active reject DBNull. The other six columns allow
        ''' DBNull and have matching Is...Null and Set...Null members on the row.
        ''' </summary>
        Private Sub InitClass()
            m_dcfldOperatorCode = New DataColumn(FieldNamefldOperatorCode, GetType(Short), Nothing, MappingType.Element)
            m_dcfldOperatorCode.AllowDBNull = False
            Me.Columns.Add(m_dcfldOperatorCode)
            m_dcfldOperatorName = New DataColumn(FieldNamefldOperatorName, GetType(String), Nothing, MappingType.Element)
            m_dcfldOperatorName.AllowDBNull = False
            Me.Columns.Add(m_dcfldOperatorName)
            m_dcfldOperatorPassword = New DataColumn(FieldNamefldOperatorPassword, GetType(String), Nothing, MappingType.Element)
            m_dcfldOperatorPassword.AllowDBNull = True
            Me.Columns.Add(m_dcfldOperatorPassword)
            m_dcfldOperatorMaster = New DataColumn(FieldNamefldOperatorMaster, GetType(Boolean), Nothing, MappingType.Element)
            m_dcfldOperatorMaster.AllowDBNull = False
            Me.Columns.Add(m_dcfldOperatorMaster)
            m_dcfldOperatorActive = New DataColumn(FieldNamefldOperatorActive, GetType(Boolean), Nothing, MappingType.Element)
            m_dcfldOperatorActive.AllowDBNull = False
            Me.Columns.Add(m_dcfldOperatorActive)
            m_dcfldOperatorDomainUser = New DataColumn(FieldNamefldOperatorDomainUser, GetType(String), Nothing, MappingType.Element)
            m_dcfldOperatorDomainUser.AllowDBNull = True
            Me.Columns.Add(m_dcfldOperatorDomainUser)
            m_dcfldOperatorMSAGraderCode = New DataColumn(FieldNamefldOperatorMSAGraderCode, GetType(String), Nothing, MappingType.Element)
            m_dcfldOperatorMSAGraderCode.AllowDBNull = True
            Me.Columns.Add(m_dcfldOperatorMSAGraderCode)
            m_dcfldOperatorDomainIdentifier = New DataColumn(FieldNamefldOperatorDomainIdentifier, GetType(String), Nothing, MappingType.Element)
            m_dcfldOperatorDomainIdentifier.AllowDBNull = True
            Me.Columns.Add(m_dcfldOperatorDomainIdentifier)
            m_dcOperatorPreviledge = New DataColumn(FieldNameOperatorPreviledge, GetType(Guid), Nothing, MappingType.Element)
            m_dcOperatorPreviledge.AllowDBNull = True
            Me.Columns.Add(m_dcOperatorPreviledge)
            m_dcfldOperatorTimeoutMinutes = New DataColumn(FieldNamefldOperatorTimeoutMinutes, GetType(Integer), Nothing, MappingType.Element)
            m_dcfldOperatorTimeoutMinutes.AllowDBNull = True
            Me.Columns.Add(m_dcfldOperatorTimeoutMinutes)
        End Sub

        ''' <summary>
        ''' Returns a detached row that already has this table's schema. It joins the table only
        ''' when it is passed to AddOPERATORRow.
        ''' </summary>
        Public Function NewOPERATORRow() As clsDbOPERATOR.clsDrOPERATOR
            Return CType(Me.NewRow(), clsDbOPERATOR.clsDrOPERATOR)
        End Function

        ''' <summary>
        ''' NewRow calls this, which makes every row of the table a clsDrOPERATOR.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDbOPERATOR.clsDrOPERATOR(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDbOPERATOR.clsDrOPERATOR)
        End Function

        ''' <summary>
        ''' The base handler runs first, so ordinary RowChanged subscribers are notified before the
        ''' typed subscribers. The same order holds in the three overrides below.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent OPERATORRowChanged(Me, New clsDbOPERATOR.clsDtOPERATORRowChangeEventArgs(CType(e.Row, clsDbOPERATOR.clsDrOPERATOR), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent OPERATORRowChanging(Me, New clsDbOPERATOR.clsDtOPERATORRowChangeEventArgs(CType(e.Row, clsDbOPERATOR.clsDrOPERATOR), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent OPERATORRowDeleted(Me, New clsDbOPERATOR.clsDtOPERATORRowChangeEventArgs(CType(e.Row, clsDbOPERATOR.clsDrOPERATOR), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent OPERATORRowDeleting(Me, New clsDbOPERATOR.clsDtOPERATORRowChangeEventArgs(CType(e.Row, clsDbOPERATOR.clsDrOPERATOR), e.Action))
        End Sub

        ''' <summary>
        ''' Takes the row out of the collection at once. This differs from calling Delete on the
        ''' row, which only marks it for deletion.
        ''' </summary>
        Public Sub RemoveOPERATORRow(ByVal row As clsDbOPERATOR.clsDrOPERATOR)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Signature shared by the four typed row events.
        ''' </summary>
        Public Delegate Sub OPERATORRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbOPERATOR.clsDtOPERATORRowChangeEventArgs)

    End Class

    ''' <summary>
    ''' Typed row. Every property reads or writes through the column fields of the table that owns
    ''' it.
    ''' </summary>
    Public Class clsDrOPERATOR
        Inherits DataRow

        Private m_dtOPERATOR As clsDbOPERATOR.clsDtOPERATOR

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            ' Cached once, when the row is built. This relies on the table's column fields being
            ' set by that time.
            m_dtOPERATOR = CType(Me.Table, clsDbOPERATOR.clsDtOPERATOR)
        End Sub

        Public Property fldOperatorCode() As Short
            Get
                ' Code, name, master and active have no null check. A DBNull in one of them raises
                ' the conversion's own InvalidCastException, which is not wrapped.
                Return CShort(Me.Item(m_dtOPERATOR.fldOperatorCodeColumn))
            End Get
            Set(ByVal value As Short)
                Me.Item(m_dtOPERATOR.fldOperatorCodeColumn) = value
            End Set
        End Property

        Public Property fldOperatorName() As String
            Get
                Return CStr(Me.Item(m_dtOPERATOR.fldOperatorNameColumn))
            End Get
            Set(ByVal value As String)
                Me.Item(m_dtOPERATOR.fldOperatorNameColumn) = value
            End Set
        End Property

        Public Property fldOperatorPassword() As String
            Get
                ' Reading a DBNull makes CStr throw InvalidCastException. The nullable getters
                ' turn this into a StrongTypingException, so callers should check
                ' IsfldOperatorPasswordNull first.
                Try
                    Return CStr(Me.Item(m_dtOPERATOR.fldOperatorPasswordColumn))
                Catch ex As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldOperatorPassword' in table 'dtDataTable' is DBNull.", ex)
                End Try
            End Get
            Set(ByVal value As String)
                Me.Item(m_dtOPERATOR.fldOperatorPasswordColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Use this before reading fldOperatorPassword to avoid the StrongTypingException.
        ''' </summary>
        Public Function IsfldOperatorPasswordNull() As Boolean
            Return Me.IsNull(m_dtOPERATOR.fldOperatorPasswordColumn)
        End Function

        ''' <summary>
        ''' Stores DBNull, which the column permits because it allows null.
        ''' </summary>
        Public Sub SetfldOperatorPasswordNull()
            Me.Item(m_dtOPERATOR.fldOperatorPasswordColumn) = Convert.DBNull
        End Sub

        Public Property fldOperatorMaster() As Boolean
            Get
                Return CBool(Me.Item(m_dtOPERATOR.fldOperatorMasterColumn))
            End Get
            Set(ByVal value As Boolean)
                Me.Item(m_dtOPERATOR.fldOperatorMasterColumn) = value
            End Set
        End Property

        Public Property fldOperatorActive() As Boolean
            Get
                Return CBool(Me.Item(m_dtOPERATOR.fldOperatorActiveColumn))
            End Get
            Set(ByVal value As Boolean)
                Me.Item(m_dtOPERATOR.fldOperatorActiveColumn) = value
            End Set
        End Property

        Public Property fldOperatorDomainUser() As String
            Get
                Try
                    Return CStr(Me.Item(m_dtOPERATOR.fldOperatorDomainUserColumn))
                Catch ex As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldOperatorDomainUser' in table 'dtDataTable' is DBNull.", ex)
                End Try
            End Get
            Set(ByVal value As String)
                Me.Item(m_dtOPERATOR.fldOperatorDomainUserColumn) = value
            End Set
        End Property

        Public Function IsfldOperatorDomainUserNull() As Boolean
            Return Me.IsNull(m_dtOPERATOR.fldOperatorDomainUserColumn)
        End Function

        Public Sub SetfldOperatorDomainUserNull()
            Me.Item(m_dtOPERATOR.fldOperatorDomainUserColumn) = Convert.DBNull
        End Sub

        Public Property fldOperatorMSAGraderCode() As String
            Get
                Try
                    Return CStr(Me.Item(m_dtOPERATOR.fldOperatorMSAGraderCodeColumn))
                Catch ex As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldOperatorMSAGraderCode' in table 'dtDataTable' is DBNull.", ex)
                End Try
            End Get
            Set(ByVal value As String)
                Me.Item(m_dtOPERATOR.fldOperatorMSAGraderCodeColumn) = value
            End Set
        End Property

        Public Function IsfldOperatorMSAGraderCodeNull() As Boolean
            Return Me.IsNull(m_dtOPERATOR.fldOperatorMSAGraderCodeColumn)
        End Function

        Public Sub SetfldOperatorMSAGraderCodeNull()
            Me.Item(m_dtOPERATOR.fldOperatorMSAGraderCodeColumn) = Convert.DBNull
        End Sub

        Public Property fldOperatorDomainIdentifier() As String
            Get
                Try
                    Return CStr(Me.Item(m_dtOPERATOR.fldOperatorDomainIdentifierColumn))
                Catch ex As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldOperatorDomainIdentifier' in table 'dtDataTable' is DBNull.", ex)
                End Try
            End Get
            Set(ByVal value As String)
                Me.Item(m_dtOPERATOR.fldOperatorDomainIdentifierColumn) = value
            End Set
        End Property

        Public Function IsfldOperatorDomainIdentifierNull() As Boolean
            Return Me.IsNull(m_dtOPERATOR.fldOperatorDomainIdentifierColumn)
        End Function

        Public Sub SetfldOperatorDomainIdentifierNull()
            Me.Item(m_dtOPERATOR.fldOperatorDomainIdentifierColumn) = Convert.DBNull
        End Sub

        Public Property OperatorPreviledge() As Guid
            Get
                Try
                    ' A DBNull cannot be converted to a Guid, so this throws and the catch wraps
                    ' the error as a StrongTypingException.
                    Return CType(Me.Item(m_dtOPERATOR.OperatorPreviledgeColumn), Guid)
                Catch ex As InvalidCastException
                    Throw New StrongTypingException("The value for column 'OperatorPreviledge' in table 'dtDataTable' is DBNull.", ex)
                End Try
            End Get
            Set(ByVal value As Guid)
                Me.Item(m_dtOPERATOR.OperatorPreviledgeColumn) = value
            End Set
        End Property

        Public Function IsOperatorPreviledgeNull() As Boolean
            Return Me.IsNull(m_dtOPERATOR.OperatorPreviledgeColumn)
        End Function

        Public Sub SetOperatorPreviledgeNull()
            Me.Item(m_dtOPERATOR.OperatorPreviledgeColumn) = Convert.DBNull
        End Sub

        Public Property fldOperatorTimeoutMinutes() As Integer
            Get
                Try
                    ' An empty timeout is DBNull and leads to the StrongTypingException. Use
                    ' IsfldOperatorTimeoutMinutesNull to tell an unset timeout from a stored
                    ' value.
                    Return CInt(Me.Item(m_dtOPERATOR.fldOperatorTimeoutMinutesColumn))
                Catch ex As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldOperatorTimeoutMinutes' in table 'dtDataTable' is DBNull.", ex)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me.Item(m_dtOPERATOR.fldOperatorTimeoutMinutesColumn) = value
            End Set
        End Property

        Public Function IsfldOperatorTimeoutMinutesNull() As Boolean
            Return Me.IsNull(m_dtOPERATOR.fldOperatorTimeoutMinutesColumn)
        End Function

        Public Sub SetfldOperatorTimeoutMinutesNull()
            Me.Item(m_dtOPERATOR.fldOperatorTimeoutMinutesColumn) = Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Carries the typed row and the action that the base DataRowChangeEventArgs reported, such as
    ''' Add, Change or Delete.
    ''' </summary>
    Public Class clsDtOPERATORRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDbOPERATOR.clsDrOPERATOR
        Private eventAction As DataRowAction

        ''' <summary>
        ''' Stores the values exactly as given. The row can later be read back through Row and the
        ''' action through Action.
        ''' </summary>
        Public Sub New(ByVal row As clsDbOPERATOR.clsDrOPERATOR, ByVal action As DataRowAction)
            eventRow = row
            eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDbOPERATOR.clsDrOPERATOR
            Get
                Return eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return eventAction
            End Get
        End Property

    End Class

End Class
