' Typed ADO.NET container for receipt options, each a row of receipt name, option name, optional
' sort order and a Boolean value. clsDsPosReceiptOptions creates the clsDtPosReceiptOptions table
' and adds it to its Tables. The table defines the four columns and makes every new row a
' clsDrPosReceiptOptions through NewRowFromBuilder. Each row keeps a reference to its typed table
' for its property accessors. Cached references, the dataset's table field and the table's column
' fields, must be re-bound through InitVars after clone, deserialization, XML reads and table
' removal. Otherwise they point at objects the dataset no longer holds.
Option Strict Off
Option Explicit On

Partial Public NotInheritable Class clsDbPosReceiptOptions
	
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    Partial Public Class clsDtPosReceiptOptions
        Inherits TypedTableBase(Of clsDrPosReceiptOptions)
		
        ''' <summary>
        ''' Cached column references. InitClass sets them while it creates the columns, and InitVars
        ''' re-reads them by name from an existing Columns collection.
        ''' </summary>
        Private m_dcReceiptName As DataColumn
        Private m_dcReceiptOptionName As DataColumn
        Private m_dcReceiptOptionSortOrder As DataColumn
        Private m_dcReceiptOptionValue As DataColumn
		
        ''' <summary>
        ''' Handler signature shared by the four typed row events below; each carries the row
        ''' already cast to clsDrPosReceiptOptions plus the base DataRowAction.
        ''' </summary>
        Public Delegate Sub PosReceiptOptionsRowChangeEventHandler(sender As Object, e As clsDtPosReceiptOptionsRowChangeEventArgs)
		
        Public Event PosReceiptOptionsRowChanging As PosReceiptOptionsRowChangeEventHandler
		
        Public Event PosReceiptOptionsRowChanged As PosReceiptOptionsRowChangeEventHandler
		
        Public Event PosReceiptOptionsRowDeleting As PosReceiptOptionsRowChangeEventHandler
		
        Public Event PosReceiptOptionsRowDeleted As PosReceiptOptionsRowChangeEventHandler
		
        ''' <summary>
        ''' NewRow goes through NewRowFromBuilder, so the cast to the typed row holds. ItemArray
        ''' fills columns by position, so the array must follow InitClass's order: e.g. ("Main",
        ''' "Logo", 1, True) puts 1 in sort order. Rows.Add raises the Changing/Changed events with
        ''' Action Add. Sort order is an Integer here, so this path never stores DBNull there.
        ''' </summary>
        Public Function AddPosReceiptOptionsRow(ReceiptName As String, ReceiptOptionName As String, ReceiptOptionSortOrder As Integer, ReceiptOptionValue As Boolean) As clsDrPosReceiptOptions
            Dim rowPosReceiptOptionsRow As clsDrPosReceiptOptions = CType(NewRow, clsDrPosReceiptOptions)
            Dim columnValuesArray() As Object = New Object() {ReceiptName, ReceiptOptionName, ReceiptOptionSortOrder, ReceiptOptionValue}
            rowPosReceiptOptionsRow.ItemArray = columnValuesArray
            Rows.Add(rowPosReceiptOptionsRow)
            Return rowPosReceiptOptionsRow
        End Function
		
        ''' <summary>
        ''' MyBase.Clone builds the copy through CreateInstance; InitVars then re-reads the column
        ''' fields from the clone's own Columns so they do not keep whatever was set while the copy
        ''' was built.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtPosReceiptOptions = CType(MyBase.Clone, clsDtPosReceiptOptions)
            cln.InitVars()
            Return cln
        End Function
		
        ''' <summary>
        ''' Base cloning uses this to create the new table, which is what lets Clone cast the result
        ''' to clsDtPosReceiptOptions.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtPosReceiptOptions
        End Function
		
        ''' <summary>
        ''' Uses the string indexer of DataColumnCollection, which returns Nothing for an absent
        ''' column, so a missing column leaves its field Nothing instead of throwing here.
        ''' </summary>
        Friend Sub InitVars()
            m_dcReceiptName = MyBase.Columns(FieldNameReceiptName)
            m_dcReceiptOptionName = MyBase.Columns(FieldNameReceiptOptionName)
            m_dcReceiptOptionSortOrder = MyBase.Columns(FieldNameReceiptOptionSortOrder)
            m_dcReceiptOptionValue = MyBase.Columns(FieldNameReceiptOptionValue)
        End Sub
		
        ''' <summary>
        ''' Creates the columns in the order AddPosReceiptOptionsRow's ItemArray relies on. Only the
        ''' sort order column accepts DBNull. MappingType.Element writes each column as a child
        ''' element in XML.
        ''' </summary>
        Private Sub InitClass()
            m_dcReceiptName = New DataColumn(FieldNameReceiptName, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcReceiptName.AllowDBNull = false    'False
            MyBase.Columns.Add(m_dcReceiptName)
			
            m_dcReceiptOptionName = New DataColumn(FieldNameReceiptOptionName, GetType(String), Nothing, System.Data.MappingType.Element)
            m_dcReceiptOptionName.AllowDBNull = false    'False
            MyBase.Columns.Add(m_dcReceiptOptionName)
			
            m_dcReceiptOptionSortOrder = New DataColumn(FieldNameReceiptOptionSortOrder, GetType(Integer), Nothing, System.Data.MappingType.Element)
            m_dcReceiptOptionSortOrder.AllowDBNull = true    'True
            MyBase.Columns.Add(m_dcReceiptOptionSortOrder)
			
            m_dcReceiptOptionValue = New DataColumn(FieldNameReceiptOptionValue, GetType(Boolean), Nothing, System.Data.MappingType.Element)
            m_dcReceiptOptionValue.AllowDBNull = false    'False
            MyBase.Columns.Add(m_dcReceiptOptionValue)
        End Sub
		
        ''' <summary>
        ''' The returned row is detached and not in Rows until added; unset non-null columns must be
        ''' filled before adding.
        ''' </summary>
        Public Function NewPosReceiptOptionsRow() As clsDrPosReceiptOptions
            Return CType(NewRow, clsDrPosReceiptOptions)
        End Function
		
        ''' <summary>
        ''' The base table calls this for every row it creates, including NewRow, loading and
        ''' merging, so every row in this table is a clsDrPosReceiptOptions and the casts in the
        ''' event overrides hold.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New clsDrPosReceiptOptions(builder)
        End Function
		
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosReceiptOptions)
        End Function
		
        ''' <summary>
        ''' The base call runs first, so untyped RowChanged subscribers see the change before typed
        ''' ones. The check on the implicit PosReceiptOptionsRowChangedEvent field skips building
        ''' event args when no typed handler is attached.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (PosReceiptOptionsRowChangedEvent) Is Nothing) Then
                RaiseEvent PosReceiptOptionsRowChanged(Me, New clsDtPosReceiptOptionsRowChangeEventArgs(CType(e.Row, clsDrPosReceiptOptions), e.Action))
            End If
        End Sub
		
        ''' <summary>
        ''' Fires before the proposed change is applied, with e.Action telling whether it is an add,
        ''' change, commit or rollback; same ordering and null check as OnRowChanged.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (PosReceiptOptionsRowChangingEvent) Is Nothing) Then
                RaiseEvent PosReceiptOptionsRowChanging(Me, New clsDtPosReceiptOptionsRowChangeEventArgs(CType(e.Row, clsDrPosReceiptOptions), e.Action))
            End If
        End Sub
		
        ''' <summary>
        ''' Same pattern for deletion after the row state is Deleted.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (PosReceiptOptionsRowDeletedEvent) Is Nothing) Then
                RaiseEvent PosReceiptOptionsRowDeleted(Me, New clsDtPosReceiptOptionsRowChangeEventArgs(CType(e.Row, clsDrPosReceiptOptions), e.Action))
            End If
        End Sub
		
        ''' <summary>
        ''' Same pattern, raised before a row is marked Deleted.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (PosReceiptOptionsRowDeletingEvent) Is Nothing) Then
                RaiseEvent PosReceiptOptionsRowDeleting(Me, New clsDtPosReceiptOptionsRowChangeEventArgs(CType(e.Row, clsDrPosReceiptOptions), e.Action))
            End If
        End Sub
		
        ''' <summary>
        ''' Rows.Remove acts as Delete followed by AcceptChanges, so the deleting events fire but
        ''' the row then leaves the collection instead of staying marked Deleted.
        ''' </summary>
        Public Sub RemovePosReceiptOptionsRow(row As clsDrPosReceiptOptions)
            Rows.Remove(row)
        End Sub
		
    End Class
	
    ''' <summary>
    ''' Represent strongly named DataRow class.
    ''' </summary>
    Public Class clsDrPosReceiptOptions
        Inherits DataRow
		
        ''' <summary>
        ''' Typed owning table, captured once so the accessors need not cast Me.Table on every read.
        ''' </summary>
        Private m_dtPosReceiptOptions As clsDtPosReceiptOptions
		
        ''' <summary>
        ''' The builder ties the row to its table, so Me.Table is already set when the cast runs.
        ''' </summary>
        Friend Sub New(rb As DataRowBuilder)
            MyBase.New(rb)
            m_dtPosReceiptOptions = CType(Me.Table, clsDtPosReceiptOptions)
        End Sub
		
        Public Property ReceiptName As String
            Get
                ' Reading this on a new row before it is assigned finds DBNull, and CType then
                ' throws InvalidCastException, which is not wrapped as it is for sort order.
                Return CType(Me(m_dtPosReceiptOptions.ReceiptNameColumn), String)
            End Get
            Set(value As String)
                Me(m_dtPosReceiptOptions.ReceiptNameColumn) = value
            End Set
        End Property
		
        Public Property ReceiptOptionName As String
            Get
                Return CType(Me(m_dtPosReceiptOptions.ReceiptOptionNameColumn), String)
            End Get
            Set(value As String)
                Me(m_dtPosReceiptOptions.ReceiptOptionNameColumn) = value
            End Set
        End Property
		
        ''' <summary>
        ''' Sort order is the only nullable column; a DBNull read becomes a StrongTypingException,
        ''' so callers should test IsReceiptOptionSortOrderNull first.
        ''' </summary>
        Public Property ReceiptOptionSortOrder As Integer
            Get
                Try
                    Return CType(Me(m_dtPosReceiptOptions.ReceiptOptionSortOrderColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ReceiptOptionSortOrder' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(value As Integer)
                ' The setter takes an Integer, so assigning Nothing stores 0, not DBNull.
                Me(m_dtPosReceiptOptions.ReceiptOptionSortOrderColumn) = value
            End Set
        End Property
		
        Public Function IsReceiptOptionSortOrderNull() As Boolean
            Return Me.IsNull(m_dtPosReceiptOptions.ReceiptOptionSortOrderColumn)
        End Function
		
        ''' <summary>
        ''' The only way to clear sort order, because the Integer setter cannot carry DBNull.
        ''' </summary>
        Public Sub SetReceiptOptionSortOrderNull()
            Me(m_dtPosReceiptOptions.ReceiptOptionSortOrderColumn) = System.Convert.DBNull
        End Sub
		
        Public Property ReceiptOptionValue As Boolean
            Get
                ' A DBNull value makes CType throw InvalidCastException here.
                Return CType(Me(m_dtPosReceiptOptions.ReceiptOptionValueColumn), Boolean)
            End Get
            Set(value As Boolean)
                Me(m_dtPosReceiptOptions.ReceiptOptionValueColumn) = value
            End Set
        End Property
		
    End Class
	
    ''' <summary>
    ''' Row event argument class
    ''' </summary>
    Public Class clsDtPosReceiptOptionsRowChangeEventArgs
        Inherits EventArgs
		
        ''' <summary>
        ''' Both fields are set once by the constructor and exposed read-only.
        ''' </summary>
        Private eventRow As clsDrPosReceiptOptions
		
        Private eventAction As DataRowAction
		
        Public Sub New(row As clsDrPosReceiptOptions, action As DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
		
        Public ReadOnly Property Row As clsDrPosReceiptOptions
            Get
                Return Me.eventRow
            End Get
        End Property
		
        Public ReadOnly Property Action As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
	
End Class
''' <summary>
''' Dataset owning the single typed table; dtPosReceiptOptions is the cached reference that InitVars
''' keeps in step with Tables.
''' </summary>
Public Class clsDsPosReceiptOptions
    Inherits DataSet
	
    Private dtPosReceiptOptions As clsDbPosReceiptOptions.clsDtPosReceiptOptions
	
    ''' <summary>
    ''' Stored in this class's own field by the override below; IncludeSchema means the serialized
    ''' form carries the full schema text.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Public Sub New()
        MyBase.New
        ' BeginInit/EndInit bracket InitClass. The handlers attached afterwards call InitVars when
        ' a table or relation is removed, clearing the cached field.
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        ' The false argument asks the base not to build the schema itself; this constructor does
        ' so below. In the binary case the base has already restored the tables, so only the table
        ' field is re-bound and the column fields are left alone.
        MyBase.New(info, context, false)
        If (IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' Schema text saved under "XmlSchema" during serialization.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        If (DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            ' Loads the schema into a scratch DataSet. If it has a PosReceiptOptions table, that
            ' table is wrapped as the typed table before the rest is merged with
            ' MissingSchemaAction.Add, keeping any extra tables or columns. Dataset-level settings
            ' are copied across by hand.
            Dim ds As DataSet = New DataSet
            Dim schemaReader As System.Xml.XmlTextReader = New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema))
            ' With no resolver, external references in the schema text are not fetched.
            schemaReader.XmlResolver = Nothing
            ds.ReadXmlSchema(schemaReader)
            If (Not (ds.Tables("PosReceiptOptions")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosReceiptOptions.clsDtPosReceiptOptions(ds.Tables("PosReceiptOptions")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            ' Without the full schema, the schema text is read straight into this dataset.
            Dim schemaReader As System.Xml.XmlTextReader = New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema))
            schemaReader.XmlResolver = Nothing
            Me.ReadXmlSchema(schemaReader)
        End If
        ' Row data is loaded only after the schema exists, so values land in the right columns.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
	
    <System.ComponentModel.Browsable(false),  _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property PosReceiptOptions() As clsDbPosReceiptOptions.clsDtPosReceiptOptions
        Get
            Return Me.dtPosReceiptOptions
        End Get
    End Property
	
    <System.ComponentModel.BrowsableAttribute(true),  _
     System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
	
    ''' <summary>
    ''' Hidden keeps designers from serializing the collections; the tables come from InitClass
    ''' instead.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
	
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        ' Rebuilds the typed table with the same sequence as the public constructor, but attaches
        ' no schema-change handlers.
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Public Overrides Function Clone() As DataSet
        ' InitVars binds the clone's own table and columns. The mode is copied explicitly because
        ' it lives in this class's field.
        Dim cln As clsDsPosReceiptOptions = CType(MyBase.Clone,clsDsPosReceiptOptions)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' With ShouldSerializeRelations, keeps designer code from writing out the collections.
        Return false
    End Function
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Sub ReadXmlSerializable(reader As System.Xml.XmlReader)
        ' Reset clears everything, including the typed table, before it is rebuilt from a scratch
        ' DataSet, as in the deserialization constructor. Either branch ends in InitVars so the
        ' cached field points at the new table.
        If (DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As DataSet = New DataSet
            ds.ReadXml(reader)
            If (Not (ds.Tables("PosReceiptOptions")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosReceiptOptions.clsDtPosReceiptOptions(ds.Tables("PosReceiptOptions")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream
        ' The schema is written to memory and the stream rewound to 0; otherwise the reader would
        ' start at the end and read nothing.
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Friend Overloads Sub InitVars()
        ' Shorthand that re-binds both the table field and the table's column fields.
        Me.InitVars(true)
    End Sub
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Friend Overloads Sub InitVars(initTable As Boolean)
        ' The lookup is by the name "PosReceiptOptions". An absent table gives Nothing and column
        ' binding is skipped; a table of that name that is not the typed class makes the CType
        ' throw.
        Me.dtPosReceiptOptions = CType(MyBase.Tables("PosReceiptOptions"),clsDbPosReceiptOptions.clsDtPosReceiptOptions)
        If (initTable = true) Then
            If (Not (Me.dtPosReceiptOptions) Is Nothing) Then
                Me.dtPosReceiptOptions.InitVars
            End If
        End If
    End Sub
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub InitClass()
        ' The table's name must equal the "PosReceiptOptions" used by InitVars and the read paths,
        ' or the cached field ends up Nothing.
        Me.DataSetName = "PosReceiptOptions"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosReceiptOptions.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
        Me.dtPosReceiptOptions = New clsDbPosReceiptOptions.clsDtPosReceiptOptions
        MyBase.Tables.Add(Me.dtPosReceiptOptions)
    End Sub
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Private Function ShouldSerializePosReceiptOptions() As Boolean
        ' Follows the ShouldSerialize naming pattern for the PosReceiptOptions property, telling
        ' designers not to write it out.
        Return false
    End Function
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub SchemaChanged(sender As Object, e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals matter: if the typed table was removed, InitVars sets the field to
        ' Nothing; additions are ignored.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
	
    <System.Diagnostics.DebuggerStepThrough()>  _
    Public Shared Function GetTypedDataSetSchema(xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsPosReceiptOptions = New clsDsPosReceiptOptions
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream
            Try
                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current,System.Xml.Schema.XmlSchema)
                    ' s2 is reused for each candidate schema, so it is emptied before writing.
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0
						
                        ' Both ReadByte calls advance together, and the loop stops at s1's end or
                        ' at the first differing byte. E.g. with two 500-byte schemas differing at
                        ' byte 120, Position ends at 121, so the next candidate is tried.
                        Do While ((s1.Position <> s1.Length)  _
                                    AndAlso (s1.ReadByte = s2.ReadByte))
							
							
                        Loop
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If
					
                Loop
            Finally
                ' Runs on the early return too, so both streams are closed on every path.
                If (Not (s1) Is Nothing) Then
                    s1.Close
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close
                End If
            End Try
        End If
        ' Reached when the namespace is absent or no candidate matched.
        xs.Add(dsSchema)
        Return type
    End Function
	
    ''' <summary>
    ''' Same signature as the table's nested handler delegate, declared at dataset level.
    ''' </summary>
    Public Delegate Sub PosReceiptOptionsRowChangeEventHandler(sender As Object, e As clsDbPosReceiptOptions.clsDtPosReceiptOptionsRowChangeEventArgs)
	
End Class
