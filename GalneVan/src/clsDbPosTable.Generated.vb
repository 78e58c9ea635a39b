' Defines a strongly typed ADO.NET table, row and data set for point-of-sale tables, plus a query
' that loads the active tables from SQL Server. GetActiveTables reads rows with a SqlDataReader
' and wraps each one in a RestaurantTable. The typed table clsDtPosTable keeps its columns in
' fields and raises typed row events. clsDrPosTable reads and writes cells through those cached
' columns. clsDsPosTable hosts one such table and rebuilds it after binary or XML deserialization,
' cloning and schema changes, always re-binding the column fields with InitVars after the columns
' exist.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosTable

    ''' <summary>
    ''' The connection must already be open, because ExecuteReader does not open it. Only rows with
    ''' Active = 1 are read. They are ordered by SortOrder, then by Name; SQL Server puts NULL
    ''' SortOrder values first in ascending order. An empty result gives an empty list, not Nothing.
    ''' The Active and SortOrder columns are filtered and sorted on but are not selected.
    ''' </summary>
    Public Shared Function GetActiveTables(ByVal scConnection As SqlConnection) As List(Of RestaurantTable)
        Dim lstTables As List(Of RestaurantTable) = New List(Of RestaurantTable)()
        Dim strSql As String = "SELECT [PosTableID], [Location], [Name], [Capacity] FROM [PosTable] WHERE [Active] = 1 ORDER BY [SortOrder] ASC, [Name] ASC"
        Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
            Using sdrReader As SqlDataReader = scCommand.ExecuteReader()
                Try
                    While sdrReader.Read()
                        ' A new Ordinals object is built from the reader for each row, and the
                        ' current row's values are copied before the next Read moves the cursor.
                        lstTables.Add(New RestaurantTable(New DbPcsPosTable(sdrReader, New DbPcsPosTable.Ordinals(sdrReader))))
                    End While
                Finally
                    ' Closing in Finally releases the reader even if building a RestaurantTable
                    ' throws partway through the loop. The enclosing Using would also dispose it.
                    sdrReader.Close()
                End Try
            End Using
        End Using
        Return lstTables
    End Function

    Partial Public Class clsDtPosTable
        Inherits TypedTableBase(Of clsDrPosTable)

        ''' <summary>
        ''' Each column field is set by InitClass for a freshly built table, or by InitVars for a
        ''' cloned or deserialized table whose columns already exist. The typed properties return
        ''' whatever these fields hold, so they are Nothing until one of those two runs.
        ''' </summary>
        Private m_dcPosTableID As DataColumn

        Private m_dcLocation As DataColumn

        Private m_dcName As DataColumn

        Private m_dcCapacity As DataColumn

        Private m_dcActive As DataColumn

        Private m_dcSortOrder As DataColumn

        ''' <summary>
        ''' BeginInit and EndInit bracket the column creation so the table finishes initializing
        ''' only once all six columns are added.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.TableName = "PosTable"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from a table read from XML or a schema. It creates no
        ''' columns; the caller merges the data in and then calls InitVars. table must belong to a
        ''' DataSet, since its DataSet is dereferenced. Case sensitivity, locale and namespace are
        ''' copied only when they differ from that DataSet's, so matching values stay inherited from
        ''' the hosting data set.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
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
        ''' The base constructor restores columns and rows from the stream, and InitVars then binds
        ''' the column fields to them by name.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        Public ReadOnly Property PosTableIDColumn() As DataColumn
            Get
                Return Me.m_dcPosTableID
            End Get
        End Property

        Public ReadOnly Property LocationColumn() As DataColumn
            Get
                Return Me.m_dcLocation
            End Get
        End Property

        Public ReadOnly Property NameColumn() As DataColumn
            Get
                Return Me.m_dcName
            End Get
        End Property

        Public ReadOnly Property CapacityColumn() As DataColumn
            Get
                Return Me.m_dcCapacity
            End Get
        End Property

        Public ReadOnly Property ActiveColumn() As DataColumn
            Get
                Return Me.m_dcActive
            End Get
        End Property

        Public ReadOnly Property SortOrderColumn() As DataColumn
            Get
                Return Me.m_dcSortOrder
            End Get
        End Property

        ''' <summary>
        ''' Same as Rows.Count; for example, three added rows give 3.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The cast succeeds because NewRowFromBuilder makes every row in this table a
        ''' clsDrPosTable. An index outside 0 to Count - 1 throws from the Rows collection.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPosTable
            Get
                Return CType(Me.Rows(index), clsDrPosTable)
            End Get
        End Property

        Public Event PosTableRowChanging As PosTableRowChangeEventHandler

        Public Event PosTableRowChanged As PosTableRowChangeEventHandler

        Public Event PosTableRowDeleting As PosTableRowChangeEventHandler

        Public Event PosTableRowDeleted As PosTableRowChangeEventHandler

        Public Overloads Sub AddPosTableRow(ByVal row As clsDrPosTable)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' The array order must match the column order set in InitClass, because ItemArray assigns
        ''' values by position. A Nothing Location or Name breaks the non-null rule on that column
        ''' and makes the assignment throw before the row is added.
        ''' </summary>
        Public Overloads Function AddPosTableRow(ByVal PosTableID As System.Guid, ByVal Location As String, ByVal Name As String, ByVal Capacity As Integer, ByVal Active As Boolean, ByVal SortOrder As Integer) As clsDrPosTable
            Dim rowclsDrPosTable As clsDrPosTable = CType(Me.NewRow, clsDrPosTable)
            Dim columnValuesArray() As Object = New Object() {PosTableID, Location, Name, Capacity, Active, SortOrder}
            rowclsDrPosTable.ItemArray = columnValuesArray
            Me.Rows.Add(rowclsDrPosTable)
            Return rowclsDrPosTable
        End Function

        ''' <summary>
        ''' Rebinds the column fields to the clone's own columns, so the clone's typed properties do
        ''' not point at this table's columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtPosTable = CType(MyBase.Clone, clsDtPosTable)
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosTable()
        End Function

        ''' <summary>
        ''' Looks up each column by its field-name constant. If a column is absent the lookup yields
        ''' Nothing and the matching property returns Nothing.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcPosTableID = Me.Columns(FieldNamePosTableID)
            Me.m_dcLocation = Me.Columns(FieldNameLocation)
            Me.m_dcName = Me.Columns(FieldNameName)
            Me.m_dcCapacity = Me.Columns(FieldNameCapacity)
            Me.m_dcActive = Me.Columns(FieldNameActive)
            Me.m_dcSortOrder = Me.Columns(FieldNameSortOrder)
        End Sub

        ''' <summary>
        ''' All columns reject DBNull except SortOrder, which is the only nullable column. That is
        ''' why only SortOrder has IsSortOrderNull and SetSortOrderNull helpers on the row.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcPosTableID = New DataColumn(FieldNamePosTableID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            Me.m_dcPosTableID.AllowDBNull = False
            Me.Columns.Add(Me.m_dcPosTableID)
            Me.m_dcLocation = New DataColumn(FieldNameLocation, GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.m_dcLocation.AllowDBNull = False
            Me.Columns.Add(Me.m_dcLocation)
            Me.m_dcName = New DataColumn(FieldNameName, GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.m_dcName.AllowDBNull = False
            Me.Columns.Add(Me.m_dcName)
            Me.m_dcCapacity = New DataColumn(FieldNameCapacity, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            Me.m_dcCapacity.AllowDBNull = False
            Me.Columns.Add(Me.m_dcCapacity)
            Me.m_dcActive = New DataColumn(FieldNameActive, GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcActive.AllowDBNull = False
            Me.Columns.Add(Me.m_dcActive)
            Me.m_dcSortOrder = New DataColumn(FieldNameSortOrder, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            Me.m_dcSortOrder.AllowDBNull = True
            Me.Columns.Add(Me.m_dcSortOrder)
        End Sub

        Public Function NewPosTableRow() As clsDrPosTable
            Return CType(Me.NewRow, clsDrPosTable)
        End Function

        ''' <summary>
        ''' The DataTable base calls this for every NewRow, so every row of this table is a
        ''' clsDrPosTable and the casts in Item and the event overrides hold.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPosTable(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosTable)
        End Function

        ''' <summary>
        ''' Runs the base handling first, then raises the typed event only when a handler is
        ''' attached. The check uses the event's hidden backing field, so no event-args object is
        ''' allocated otherwise. The three overrides below follow the same pattern.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.PosTableRowChangedEvent) Is Nothing) Then
                RaiseEvent PosTableRowChanged(Me, New clsDtPosTableRowChangeEventArgs(CType(e.Row, clsDrPosTable), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.PosTableRowChangingEvent) Is Nothing) Then
                RaiseEvent PosTableRowChanging(Me, New clsDtPosTableRowChangeEventArgs(CType(e.Row, clsDrPosTable), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.PosTableRowDeletedEvent) Is Nothing) Then
                RaiseEvent PosTableRowDeleted(Me, New clsDtPosTableRowChangeEventArgs(CType(e.Row, clsDrPosTable), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.PosTableRowDeletingEvent) Is Nothing) Then
                RaiseEvent PosTableRowDeleting(Me, New clsDtPosTableRowChangeEventArgs(CType(e.Row, clsDrPosTable), e.Action))
            End If
        End Sub

        Public Sub RemovePosTableRow(ByVal row As clsDrPosTable)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Typed handler signature used by the four row events above. It carries a clsDrPosTable
        ''' instead of a plain DataRow.
        ''' </summary>
        Public Delegate Sub PosTableRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosTableRowChangeEventArgs)

    End Class

    Partial Public Class clsDrPosTable
        Inherits DataRow

        ''' <summary>
        ''' The owning typed table, cached at construction so each property reaches its column
        ''' without casting Me.Table again.
        ''' </summary>
        Private m_dtPosTable As clsDtPosTable

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtPosTable = CType(Me.Table, clsDtPosTable)
        End Sub

        Public Property PosTableID() As System.Guid
            Get
                ' PosTableID is non-nullable, so this cell holds a Guid once the row has been
                ' given a value.
                Dim value As Object = Me(Me.m_dtPosTable.PosTableIDColumn)
                If (value Is Nothing) Then
                    Return Nothing
                Else
                    Return CType(value, System.Guid)
                End If
            End Get
            Set(ByVal value As System.Guid)
                Me(Me.m_dtPosTable.PosTableIDColumn) = value
            End Set
        End Property

        Public Property Location() As String
            Get
                ' Location, Name, Capacity and Active are declared non-null, so these casts
                ' succeed on any row that was accepted into the table.
                Return CType(Me(Me.m_dtPosTable.LocationColumn), System.String)
            End Get
            Set(ByVal value As System.String)
                Me(Me.m_dtPosTable.LocationColumn) = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return CType(Me(Me.m_dtPosTable.NameColumn), System.String)
            End Get
            Set(ByVal value As System.String)
                Me(Me.m_dtPosTable.NameColumn) = value
            End Set
        End Property

        Public Property Capacity() As Integer
            Get
                Return CType(Me(Me.m_dtPosTable.CapacityColumn), System.Int32)
            End Get
            Set(ByVal value As System.Int32)
                Me(Me.m_dtPosTable.CapacityColumn) = value
            End Set
        End Property

        Public Property Active() As Boolean
            Get
                Return CType(Me(Me.m_dtPosTable.ActiveColumn), System.Boolean)
            End Get
            Set(ByVal value As System.Boolean)
                Me(Me.m_dtPosTable.ActiveColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Reading a DBNull SortOrder makes the cast throw InvalidCastException, which is rewrapped
        ''' as StrongTypingException. Callers should test IsSortOrderNull before reading.
        ''' </summary>
        Public Property SortOrder() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtPosTable.SortOrderColumn), System.Int32)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'SortOrder' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosTable.SortOrderColumn) = value
            End Set
        End Property

        Public Function IsSortOrderNull() As Boolean
            Return Me.IsNull(Me.m_dtPosTable.SortOrderColumn)
        End Function

        Public Sub SetSortOrderNull()
            ' Stores DBNull rather than a number; this is the only way to clear SortOrder, because
            ' the property setter accepts only an Integer.
            Me(Me.m_dtPosTable.SortOrderColumn) = System.Convert.DBNull
        End Sub

    End Class

    ''' <summary>
    ''' Event data for the table's typed row events: the affected row and the DataRowAction reported
    ''' by the base event.
    ''' </summary>
    Public Class clsDtPosTableRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrPosTable

        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrPosTable, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosTable
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property

    End Class

End Class

''' <summary>
''' Typed data set that owns exactly one clsDtPosTable named "PosTable" and exposes it through the
''' PosTable property.
''' </summary>
Public Class clsDsPosTable
    Inherits DataSet

    ''' <summary>
    ''' Cached reference to the "PosTable" member of Tables. InitVars refreshes it after
    ''' deserialization, cloning or removal of a table, and it becomes Nothing if that table is
    ''' gone.
    ''' </summary>
    Private dtPosTable As clsDbPosTable.clsDtPosTable

    ''' <summary>
    ''' Defaults to IncludeSchema, so serialized output carries the XML schema along with the data.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()
        ' A single handler watches both the Tables and Relations collections, so removing a table
        ' or relation re-runs InitVars and refreshes the cached table reference.
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' The False argument tells the base constructor not to build the schema itself. Each
        ' branch below rebuilds the schema its own way.
        MyBase.New(info, context, False)
        ' For binary payloads the base has already restored typed tables. InitVars(False) only
        ' re-fetches the table reference, because the table's own serialization constructor has
        ' already bound its columns.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        ' With the schema included, the schema is parsed into a scratch DataSet. The typed table
        ' is added and the data set settings are copied before Merge, so Merge fills the typed
        ' table's columns instead of creating an untyped one.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("PosTable")) Is Nothing) Then
                Me.Tables.Add(New clsDbPosTable.clsDtPosTable(ds.Tables("PosTable")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' With the schema excluded, the schema string is read straight into this instance.
            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Loads the row data from the serialization info after the schema is in place; doing it
        ' earlier would leave no columns to receive the values.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <Global.System.ComponentModel.Browsable(False),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property PosTable() As clsDbPosTable.clsDtPosTable
        Get
            Return Me.dtPosTable
        End Get
    End Property

    ''' <summary>
    ''' Overridden only to keep the mode in a local field; the getter returns whatever was last set.
    ''' </summary>
    <Global.System.ComponentModel.BrowsableAttribute(True),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    ''' <summary>
    ''' Called by the base when it builds a derived instance, and gives it the same single typed
    ''' table as the public constructor.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Public Overrides Function Clone() As DataSet
        ' The base Clone copies the schema but not this local field, so the mode is copied
        ' explicitly. InitVars re-points the clone's cached table at its own copy.
        Dim cln As clsDsPosTable = CType(MyBase.Clone, clsDsPosTable)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        ' Follows the same order as the schema-included deserialization path: Reset clears the
        ' current contents, the XML is read into a scratch DataSet, and the typed table is added
        ' before Merge. Otherwise ReadXml loads directly and InitVars then rebinds the table and
        ' its columns.
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("PosTable")) Is Nothing) Then
                Me.Tables.Add(New clsDbPosTable.clsDtPosTable(ds.Tables("PosTable")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        ' The schema is written to memory and Position is reset to 0 before reading, otherwise the
        ' reader would start at the end of the stream and find nothing.
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.dtPosTable = CType(Me.Tables("PosTable"), clsDbPosTable.clsDtPosTable)
        If (initTable = True) Then
            If (Not (Me.dtPosTable) Is Nothing) Then
                Me.dtPosTable.InitVars()
            End If
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        ' Sets the data set name, namespace and constraint enforcement before adding the single
        ' typed table, so the table is created inside an already configured data set.
        Me.DataSetName = "PosTable"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosTable.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtPosTable = New clsDbPosTable.clsDtPosTable()
        Me.Tables.Add(Me.dtPosTable)
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializePosTable() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
        ' Only removals are handled; additions leave the cached reference as it is.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Returns a complex type whose only particle is xs:any in this data set's namespace. The full
    ''' data set schema is added to xs unless an identical one is already there.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsPosTable = New clsDsPosTable()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' Schemas already in the set for the same target namespace are compared byte for byte
        ' after serialization. Only equal lengths are compared; a difference at byte 37 of 500
        ' stops the inner loop with Position 38, so the next schema is tried.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Try
                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))


                        Loop
                        ' Position reaching Length means every byte matched, so the existing
                        ' schema is reused and dsSchema is not added a second time.
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If

                Loop
            Finally
                If (Not (s1) Is Nothing) Then
                    s1.Close()
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close()
                End If
            End Try
        End If
        ' Reached when no equal schema was found, including when the namespace is not yet in the
        ' set at all.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' Same signature as the handler type nested in clsDtPosTable; the table's events are declared
    ''' with that nested type, not this one.
    ''' </summary>
    Public Delegate Sub PosTableRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosTable.clsDtPosTableRowChangeEventArgs)
End Class
