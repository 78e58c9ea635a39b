' Defines a strongly typed in-memory table of markdown records and a DataSet that holds that table
' under the name PosMarkdowns. The table has five required columns: integer ID, string name,
' integer type, decimal amount and boolean enabled. Rows are built by the table through
' NewRowFromBuilder, and each row reads and writes its values through column references cached on
' its table. InitClass sets those cached references when a table is created fresh, and InitVars
' sets them by looking columns up by name after cloning, deserialization or merging, so InitVars
' must run whenever columns come from anywhere but InitClass. The DataSet likewise caches its
' table and rebinds it after cloning, XML reading, deserialization and table removal.
Partial Public NotInheritable Class clsDbPosMarkdowns

    ''' <summary>
    ''' Every row this table creates is a clsDrPosMarkdowns, because NewRowFromBuilder and
    ''' GetRowType are overridden below.
    ''' </summary>
    Public Class clsDtPosMarkdowns
        Inherits TypedTableBase(Of clsDrPosMarkdowns)

        ''' <summary>
        ''' Cached column references, set by InitClass or InitVars and read by every row property;
        ''' while one is Nothing, the matching row property cannot reach its column.
        ''' </summary>
        Private m_dcPOSMarkdownID As DataColumn
        Private m_dcPOSMarkdownName As DataColumn
        Private m_dcPOSMarkdownType As DataColumn
        Private m_dcPOSMarkdownAmount As DataColumn
        Private m_dcPOSMarkdownEnabled As DataColumn

        ''' <summary>
        ''' The name is set before InitClass adds the five columns, and the column setup is wrapped
        ''' in BeginInit and EndInit.
        ''' </summary>
        Public Sub New()
            tableName = "PosMarkdowns"
            BeginInit()
            InitClass()
            EndInit()
        End Sub

        ''' <summary>
        ''' Used when a schema-only source table is wrapped during DataSet deserialization or XML
        ''' reading. Only table-level settings are copied, and case sensitivity, locale and
        ''' namespace are copied only when they differ from the source's DataSet; otherwise they
        ''' follow this table's own DataSet. No columns are created here: they arrive when the
        ''' DataSet merges the source, and the DataSet then calls InitVars. The source must belong
        ''' to a DataSet, since its settings are compared against that DataSet.
        ''' </summary>
        Friend Sub New(ByVal table As DataTable)
            tableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Prefix = table.Prefix
            MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' The base constructor restores columns and rows from the serialized data, so only the
        ''' cached column fields still need binding by name.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            InitVars()
        End Sub

        Public ReadOnly Property POSMarkdownIDColumn() As DataColumn
            Get
                Return m_dcPOSMarkdownID
            End Get
        End Property

        Public ReadOnly Property POSMarkdownNameColumn() As DataColumn
            Get
                Return m_dcPOSMarkdownName
            End Get
        End Property

        Public ReadOnly Property POSMarkdownTypeColumn() As DataColumn
            Get
                Return m_dcPOSMarkdownType
            End Get
        End Property

        Public ReadOnly Property POSMarkdownAmountColumn() As DataColumn
            Get
                Return m_dcPOSMarkdownAmount
            End Get
        End Property

        Public ReadOnly Property POSMarkdownEnabledColumn() As DataColumn
            Get
                Return m_dcPOSMarkdownEnabled
            End Get
        End Property

        ''' <summary>
        ''' Counts entries in Rows, which still include rows marked Deleted until changes are
        ''' accepted.
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Positional access cast to the typed row; an index outside 0 to Count - 1 throws from the
        ''' underlying collection.
        ''' </summary>
        Public Default ReadOnly Property Item(ByVal index As Integer) As clsDrPosMarkdowns
            Get
                Return CType(Rows(index), clsDrPosMarkdowns)
            End Get
        End Property

        ''' <summary>
        ''' Typed counterparts of the DataTable row events, raised from the On* overrides below
        ''' after the base events.
        ''' </summary>
        Public Event PosMarkdownsRowChanging As PosMarkdownsRowChangeEventHandler
        Public Event PosMarkdownsRowChanged As PosMarkdownsRowChangeEventHandler
        Public Event PosMarkdownsRowDeleting As PosMarkdownsRowChangeEventHandler
        Public Event PosMarkdownsRowDeleted As PosMarkdownsRowChangeEventHandler

        Public Overloads Sub AddPosMarkdownsRow(ByVal row As clsDrPosMarkdowns)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Values are assigned through ItemArray in column order, so the argument order must match
        ''' the order in which InitClass adds columns. For example, (3, "Staff", 1, 10.5D, True)
        ''' puts 3 in the ID column and 10.5 in the amount column. Rows.Add then enforces the
        ''' table's constraints, and the returned row is already attached.
        ''' </summary>
        Public Overloads Function AddPosMarkdownsRow(ByVal POSMarkdownID As Integer, ByVal POSMarkdownName As String, ByVal POSMarkdownType As Integer, ByVal POSMarkdownAmount As Decimal, ByVal POSMarkdownEnabled As Boolean) As clsDrPosMarkdowns
            Dim rowclsDrPosMarkdowns As clsDrPosMarkdowns = CType(NewRow, clsDrPosMarkdowns)
            Dim columnValuesArray() As Object = {POSMarkdownID, POSMarkdownName, POSMarkdownType, POSMarkdownAmount, POSMarkdownEnabled}
            rowclsDrPosMarkdowns.ItemArray = columnValuesArray
            Rows.Add(rowclsDrPosMarkdowns)
            Return rowclsDrPosMarkdowns
        End Function

        ''' <summary>
        ''' The base clone copies the schema into a new instance obtained through CreateInstance;
        ''' InitVars then points the clone's cached fields at the clone's own columns rather than at
        ''' the original's.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtPosMarkdowns = CType(MyBase.Clone, clsDtPosMarkdowns)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets base methods such as Clone create this typed table instead of a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosMarkdowns()
        End Function

        ''' <summary>
        ''' Looks up each column by its field-name constant; a name absent from Columns leaves that
        ''' field Nothing.
        ''' </summary>
        Friend Sub InitVars()
            m_dcPOSMarkdownID = Columns(FieldNamePOSMarkdownID)
            m_dcPOSMarkdownName = Columns(FieldNamePOSMarkdownName)
            m_dcPOSMarkdownType = Columns(FieldNamePOSMarkdownType)
            m_dcPOSMarkdownAmount = Columns(FieldNamePOSMarkdownAmount)
            m_dcPOSMarkdownEnabled = Columns(FieldNamePOSMarkdownEnabled)
        End Sub

        ''' <summary>
        ''' Creates the columns in the order AddPosMarkdownsRow relies on, and each column rejects
        ''' DBNull, so every stored row holds all five values.
        ''' </summary>
        Private Sub InitClass()
            m_dcPOSMarkdownID = New DataColumn(FieldNamePOSMarkdownID, GetType(Integer), Nothing, System.Data.MappingType.Element)
            m_dcPOSMarkdownID.AllowDBNull = False
            Columns.Add(m_dcPOSMarkdownID)
            m_dcPOSMarkdownName = New DataColumn(FieldNamePOSMarkdownName, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcPOSMarkdownName.AllowDBNull = False
            Columns.Add(m_dcPOSMarkdownName)
            m_dcPOSMarkdownType = New DataColumn(FieldNamePOSMarkdownType, GetType(Integer), Nothing, System.Data.MappingType.Element)
            m_dcPOSMarkdownType.AllowDBNull = False
            Columns.Add(m_dcPOSMarkdownType)
            m_dcPOSMarkdownAmount = New DataColumn(FieldNamePOSMarkdownAmount, GetType(Decimal), Nothing, System.Data.MappingType.Element)
            m_dcPOSMarkdownAmount.AllowDBNull = False
            Columns.Add(m_dcPOSMarkdownAmount)
            m_dcPOSMarkdownEnabled = New DataColumn(FieldNamePOSMarkdownEnabled, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcPOSMarkdownEnabled.AllowDBNull = False
            Columns.Add(m_dcPOSMarkdownEnabled)
        End Sub

        ''' <summary>
        ''' Returns a detached row with no values yet; set all five properties before adding it,
        ''' because the columns reject DBNull.
        ''' </summary>
        Public Function NewPosMarkdownsRow() As clsDrPosMarkdowns
            Return CType(NewRow, clsDrPosMarkdowns)
        End Function

        ''' <summary>
        ''' Called by NewRow, so the new row can cache this table in its constructor.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrPosMarkdowns(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(clsDrPosMarkdowns)
        End Function

        ''' <summary>
        ''' Base handling runs first, so untyped RowChanged handlers fire before the typed event.
        ''' The typed event and its args are created only when a handler is subscribed.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not PosMarkdownsRowChangedEvent Is Nothing) Then
                RaiseEvent PosMarkdownsRowChanged(Me, New clsDtPosMarkdownsRowChangeEventArgs(CType(e.Row, clsDrPosMarkdowns), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not PosMarkdownsRowChangingEvent Is Nothing) Then
                RaiseEvent PosMarkdownsRowChanging(Me, New clsDtPosMarkdownsRowChangeEventArgs(CType(e.Row, clsDrPosMarkdowns), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not PosMarkdownsRowDeletedEvent Is Nothing) Then
                RaiseEvent PosMarkdownsRowDeleted(Me, New clsDtPosMarkdownsRowChangeEventArgs(CType(e.Row, clsDrPosMarkdowns), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Deletion events follow the same pattern, passing the row being deleted through the typed
        ''' event args.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not PosMarkdownsRowDeletingEvent Is Nothing) Then
                RaiseEvent PosMarkdownsRowDeleting(Me, New clsDtPosMarkdownsRowChangeEventArgs(CType(e.Row, clsDrPosMarkdowns), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' DataRowCollection.Remove deletes the row and accepts that change, so no pending delete
        ''' remains on the table.
        ''' </summary>
        Public Sub RemovePosMarkdownsRow(ByVal row As clsDrPosMarkdowns)
            Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Handler signature shared by the four typed row events.
        ''' </summary>
        Public Delegate Sub PosMarkdownsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosMarkdownsRowChangeEventArgs)

    End Class

    ''' <summary>
    ''' Row class whose properties read and write through the columns cached on its owning table.
    ''' </summary>
    Public Class clsDrPosMarkdowns
        Inherits DataRow

        Private m_dtPosMarkdowns As clsDtPosMarkdowns

        ''' <summary>
        ''' The base constructor assigns Table from the builder, so the typed table can be cached
        ''' here; the cast requires that the row comes from a clsDtPosMarkdowns.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            m_dtPosMarkdowns = CType(Table, clsDtPosMarkdowns)
        End Sub

        ''' <summary>
        ''' The getter casts the stored value, so reading a column that still holds DBNull, as on a
        ''' fresh row from NewPosMarkdownsRow, throws an invalid-cast error.
        ''' </summary>
        Public Property POSMarkdownID() As Integer
            Get
                Return CType(Me(m_dtPosMarkdowns.POSMarkdownIDColumn), Integer)
            End Get
            Set(ByVal Value As Integer)
                Me(m_dtPosMarkdowns.POSMarkdownIDColumn) = Value
            End Set
        End Property

        Public Property POSMarkdownName() As String
            Get
                Return CType(Me(m_dtPosMarkdowns.POSMarkdownNameColumn), String)
            End Get
            Set(ByVal Value As String)
                Me(m_dtPosMarkdowns.POSMarkdownNameColumn) = Value
            End Set
        End Property

        Public Property POSMarkdownType() As Integer
            Get
                Return CType(Me(m_dtPosMarkdowns.POSMarkdownTypeColumn), Integer)
            End Get
            Set(ByVal Value As Integer)
                Me(m_dtPosMarkdowns.POSMarkdownTypeColumn) = Value
            End Set
        End Property

        ''' <summary>
        ''' Kept as Decimal, so an amount such as 10.5 is stored exactly and not as a binary
        ''' fraction.
        ''' </summary>
        Public Property POSMarkdownAmount() As Decimal
            Get
                Return CType(Me(m_dtPosMarkdowns.POSMarkdownAmountColumn), Decimal)
            End Get
            Set(ByVal Value As Decimal)
                Me(m_dtPosMarkdowns.POSMarkdownAmountColumn) = Value
            End Set
        End Property

        Public Property POSMarkdownEnabled() As Boolean
            Get
                Return CType(Me(m_dtPosMarkdowns.POSMarkdownEnabledColumn), Boolean)
            End Get
            Set(ByVal Value As Boolean)
                Me(m_dtPosMarkdowns.POSMarkdownEnabledColumn) = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Immutable pair of the affected row and its DataRowAction, built by the table's On*
    ''' overrides.
    ''' </summary>
    Public Class clsDtPosMarkdownsRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrPosMarkdowns
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrPosMarkdowns, ByVal action As DataRowAction)
            MyBase.New()
            eventRow = row
            eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosMarkdowns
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

    ''' <summary>
    ''' DataSet holding the PosMarkdowns table, cached in dtPosMarkdowns; InitVars refreshes that
    ''' cache after each path that can replace the table.
    ''' </summary>
    Public Class clsDsPosMarkdowns
        Inherits DataSet

        Private dtPosMarkdowns As clsDbPosMarkdowns.clsDtPosMarkdowns

        ''' <summary>
        ''' Backs the overridden SchemaSerializationMode; IncludeSchema makes serialized data carry
        ''' the XML schema along with the rows.
        ''' </summary>
        Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        ''' <summary>
        ''' InitClass builds the schema, then SchemaChanged is attached to table and relation
        ''' changes so that removing a table refreshes the cached reference.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Public Sub New()
            MyBase.New()
            BeginInit()
            InitClass()
            Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf SchemaChanged
            AddHandler Tables.CollectionChanged, schemaChangedHandler
            AddHandler Relations.CollectionChanged, schemaChangedHandler
            EndInit()
        End Sub

        ''' <summary>
        ''' Binary-serialized data already holds the typed table, rebuilt by its own serialization
        ''' constructor, so InitVars(False) binds only the DataSet's cache. Otherwise the schema
        ''' text is read from the XmlSchema entry.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context, False)
            If (IsBinarySerialized(info, context) = True) Then
                InitVars(False)
                Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf SchemaChanged
                AddHandler Tables.CollectionChanged, schemaChangedHandler1
                AddHandler Relations.CollectionChanged, schemaChangedHandler1
                Return
            End If
            Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
            ' With the schema included, it is loaded into a plain DataSet first. The PosMarkdowns
            ' table, when present, is wrapped in the typed table and the DataSet settings are
            ' copied. Merge with MissingSchemaAction.Add then fills in the columns, after which
            ' InitVars binds them.
            If (DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
                Dim ds As New System.Data.DataSet()
                ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
                If (Not (ds.Tables("PosMarkdowns")) Is Nothing) Then
                    Tables.Add(New clsDbPosMarkdowns.clsDtPosMarkdowns(ds.Tables("PosMarkdowns")))
                End If
                DataSetName = ds.DataSetName
                Prefix = ds.Prefix
                Me.Namespace = ds.Namespace
                Locale = ds.Locale
                CaseSensitive = ds.CaseSensitive
                EnforceConstraints = ds.EnforceConstraints
                Merge(ds, False, System.Data.MissingSchemaAction.Add)
                InitVars()
            Else
                ' Without an included schema, the schema text is read straight into this instance.
                ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            End If
            ' Rows are loaded only once the schema is in place.
            GetSerializationData(info, context)
            ' As in the public constructor, a later table removal re-runs InitVars.
            Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf SchemaChanged
            AddHandler Tables.CollectionChanged, schemaChangedHandler
            AddHandler Relations.CollectionChanged, schemaChangedHandler
        End Sub

        ''' <summary>
        ''' Returns the cached table, which is Nothing when the table was removed or was absent from
        ''' the loaded data.
        ''' </summary>
        <System.ComponentModel.Browsable(False), _
         System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
        Public ReadOnly Property PosMarkdowns() As clsDbPosMarkdowns.clsDtPosMarkdowns
            Get
                Return Me.dtPosMarkdowns
            End Get
        End Property

        ''' <summary>
        ''' Kept in a local field, which InitClass sets and Clone copies.
        ''' </summary>
        <System.ComponentModel.BrowsableAttribute(True), _
         System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
        Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
            Get
                Return Me._schemaSerializationMode
            End Get
            Set(ByVal value As System.Data.SchemaSerializationMode)
                Me._schemaSerializationMode = value
            End Set
        End Property

        ''' <summary>
        ''' Shadowed only to hide Tables from designer serialization; it returns the base
        ''' collection.
        ''' </summary>
        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Shadows ReadOnly Property Tables() As DataTableCollection
            Get
                Return MyBase.Tables
            End Get
        End Property

        <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
        Public Shadows ReadOnly Property Relations() As DataRelationCollection
            Get
                Return MyBase.Relations
            End Get
        End Property

        ''' <summary>
        ''' Builds the typed schema through InitClass with the same Begin/EndInit wrapping as the
        ''' public constructor, but without attaching the schema-change handlers.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Sub InitializeDerivedDataSet()
            BeginInit()
            InitClass()
            EndInit()
        End Sub

        ''' <summary>
        ''' InitVars binds the clone's cache to the clone's own table, and the mode is copied
        ''' explicitly so the clone serializes the same way.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Public Overrides Function Clone() As DataSet
            Dim cln As clsDsPosMarkdowns = CType(MyBase.Clone, clsDsPosMarkdowns)
            cln.InitVars()
            cln.SchemaSerializationMode = Me.SchemaSerializationMode
            Return cln
        End Function

        ''' <summary>
        ''' Tables are left out of designer serialization because InitClass recreates them.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Function ShouldSerializeTables() As Boolean
            Return False
        End Function

        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Function ShouldSerializeRelations() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' When the XML carries its schema, Reset clears this DataSet and the whole document is
        ''' read into a scratch DataSet, then rebuilt here as in the serialization constructor.
        ''' Otherwise the XML is read directly into the current schema, and InitVars rebinds the
        ''' cached table and its columns.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
            If (DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
                Reset()
                Dim ds As New System.Data.DataSet()
                ds.ReadXml(reader)
                If (Not (ds.Tables("PosMarkdowns")) Is Nothing) Then
                    Tables.Add(New clsDbPosMarkdowns.clsDtPosMarkdowns(ds.Tables("PosMarkdowns")))
                End If
                DataSetName = ds.DataSetName
                Prefix = ds.Prefix
                Me.Namespace = ds.Namespace
                Locale = ds.Locale
                CaseSensitive = ds.CaseSensitive
                EnforceConstraints = ds.EnforceConstraints
                Merge(ds, False, System.Data.MissingSchemaAction.Add)
                InitVars()
            Else
                ReadXml(reader)
                InitVars()
            End If
        End Sub

        ''' <summary>
        ''' Writes the schema into memory and parses it back; Position is reset to 0 so the reader
        ''' starts at the schema's first byte and not at the end of what was written.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
            Dim stream As New System.IO.MemoryStream()
            WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
            stream.Position = 0
            Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
        End Function

        ''' <summary>
        ''' Rebinds both the DataSet's table reference and that table's column fields.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Friend Sub InitVars()
            InitVars(True)
        End Sub

        ''' <summary>
        ''' Tables("PosMarkdowns") yields Nothing when the table is absent, which leaves the cache
        ''' Nothing. Passing False binds only the DataSet-level reference, for cases where the
        ''' table's columns are already bound.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Friend Sub InitVars(ByVal initTable As Boolean)
            Me.dtPosMarkdowns = CType(Tables("PosMarkdowns"), clsDbPosMarkdowns.clsDtPosMarkdowns)
            If (initTable = True) Then
                If (Not (Me.dtPosMarkdowns) Is Nothing) Then
                    Me.dtPosMarkdowns.InitVars()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets the DataSet-level settings, including the namespace that GetTypedDataSetSchema uses
        ''' for its wildcard, and adds a freshly built typed table.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitClass()
            DataSetName = "PosMarkdowns"
            Prefix = ""
            Me.Namespace = "http://tempuri.org/PosMarkdowns.xsd"
            EnforceConstraints = True
            SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
            Me.dtPosMarkdowns = New clsDbPosMarkdowns.clsDtPosMarkdowns()
            Tables.Add(Me.dtPosMarkdowns)
        End Sub

        ''' <summary>
        ''' Keeps the designer from serializing the PosMarkdowns property, since InitClass rebuilds
        ''' the table.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Function ShouldSerializePosMarkdowns() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Only removals matter: re-running InitVars after PosMarkdowns is removed sets the cache
        ''' to Nothing, and additions are ignored.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
            If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
                InitVars()
            End If
        End Sub

        ''' <summary>
        ''' Returns a complex type whose sequence is a wildcard in this DataSet's namespace. It adds
        ''' the DataSet's schema to xs unless xs already holds a byte-identical schema for the same
        ''' target namespace.
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
            Dim ds As New clsDsPosMarkdowns()
            Dim type As New System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As New System.Xml.Schema.XmlSchemaSequence()
            Dim any As New System.Xml.Schema.XmlSchemaAny()
            any.Namespace = ds.Namespace
            sequence.Items.Add(any)
            type.Particle = sequence
            Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' Each schema already in xs for this namespace is written to s2 and compared with s1:
            ' lengths first, then byte by byte from position 0. For example, two 1200-byte schemas
            ' that match in every byte leave s1.Position at 1200, so the type is returned without
            ' adding a duplicate. A length mismatch or any differing byte moves on to the next
            ' schema.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As New System.IO.MemoryStream()
                Dim s2 As New System.IO.MemoryStream()
                Try
                    Dim schema As System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    While schemas.MoveNext
                        schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
                        ' Truncated before each write so that bytes from an earlier, longer schema
                        ' cannot linger in s2.
                        s2.SetLength(0)
                        schema.Write(s2)
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0

                            Do While ((s1.Position <> s1.Length) _
                                        AndAlso (s1.ReadByte = s2.ReadByte))


                            Loop
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If

                    End While
                Finally
                    ' Both streams are closed whether a match returns early or the loop ends.
                    If (Not (s1) Is Nothing) Then
                        s1.Close()
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close()
                    End If
                End Try
            End If
            ' Reached when no identical schema exists, including when xs holds no schema for the
            ' namespace.
            xs.Add(dsSchema)
            Return type
        End Function

        Public Delegate Sub PosMarkdownsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosMarkdowns.clsDtPosMarkdownsRowChangeEventArgs)
    End Class
