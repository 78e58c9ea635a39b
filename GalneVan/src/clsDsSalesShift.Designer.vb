Partial Public NotInheritable Class clsDbSalesShift
    Inherits Global.System.Object
    
    Partial Public Class clsDtSalesShift
        Inherits Global.System.Data.TypedTableBase(Of clsDrSalesShift)
        
        Private m_dcfldSalesShiftID As Global.System.Data.DataColumn
        
        Private m_dcfldSalesShiftOpenDate As Global.System.Data.DataColumn
        
        Private m_dcfldSalesShiftCloseDate As Global.System.Data.DataColumn
        
        Private m_dcfldSalesShiftClosed As Global.System.Data.DataColumn
        
        Private m_dcfldSalesShiftComputerName As Global.System.Data.DataColumn
        
        Private m_dcfldSalesShiftNote As Global.System.Data.DataColumn
        
        Private m_dcfldSalesShiftExported As Global.System.Data.DataColumn
        
        Public Event SalesShiftRowChanging As SalesShiftRowChangeEventHandler
        
        Public Event SalesShiftRowChanged As SalesShiftRowChangeEventHandler
        
        Public Event SalesShiftRowDeleting As SalesShiftRowChangeEventHandler
        
        Public Event SalesShiftRowDeleted As SalesShiftRowChangeEventHandler
        
        Friend Sub InitVars()
            Me.m_dcfldSalesShiftID = MyBase.Columns(clsDbSalesShift.FieldNamefldSalesShiftID)
            Me.m_dcfldSalesShiftOpenDate = MyBase.Columns(clsDbSalesShift.FieldNamefldSalesShiftOpenDate)
            Me.m_dcfldSalesShiftCloseDate = MyBase.Columns(clsDbSalesShift.FieldNamefldSalesShiftCloseDate)
            Me.m_dcfldSalesShiftClosed = MyBase.Columns(clsDbSalesShift.FieldNamefldSalesShiftClosed)
            Me.m_dcfldSalesShiftComputerName = MyBase.Columns(clsDbSalesShift.FieldNamefldSalesShiftComputerName)
            Me.m_dcfldSalesShiftNote = MyBase.Columns(clsDbSalesShift.FieldNamefldSalesShiftNote)
            Me.m_dcfldSalesShiftExported = MyBase.Columns(clsDbSalesShift.FieldNamefldSalesShiftExported)
        End Sub
        
        Private Sub InitClass()
            Me.m_dcfldSalesShiftID = New Global.System.Data.DataColumn(clsDbSalesShift.FieldNamefldSalesShiftID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldSalesShiftID.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldSalesShiftID)
            Me.m_dcfldSalesShiftOpenDate = New Global.System.Data.DataColumn(clsDbSalesShift.FieldNamefldSalesShiftOpenDate, GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldSalesShiftOpenDate.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldSalesShiftOpenDate)
            Me.m_dcfldSalesShiftCloseDate = New Global.System.Data.DataColumn(clsDbSalesShift.FieldNamefldSalesShiftCloseDate, GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldSalesShiftCloseDate.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldSalesShiftCloseDate)
            Me.m_dcfldSalesShiftClosed = New Global.System.Data.DataColumn(clsDbSalesShift.FieldNamefldSalesShiftClosed, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldSalesShiftClosed.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldSalesShiftClosed)
            Me.m_dcfldSalesShiftComputerName = New Global.System.Data.DataColumn(clsDbSalesShift.FieldNamefldSalesShiftComputerName, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldSalesShiftComputerName.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldSalesShiftComputerName)
            Me.m_dcfldSalesShiftNote = New Global.System.Data.DataColumn(clsDbSalesShift.FieldNamefldSalesShiftNote, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldSalesShiftNote.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldSalesShiftNote)
            Me.m_dcfldSalesShiftExported = New Global.System.Data.DataColumn(clsDbSalesShift.FieldNamefldSalesShiftExported, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldSalesShiftExported.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldSalesShiftExported)
        End Sub
        
        Public Function NewSalesShiftRow() As clsDrSalesShift
            Return CType(Me.NewRow,clsDrSalesShift)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New clsDrSalesShift(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(clsDrSalesShift)
        End Function
        
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.SalesShiftRowChangedEvent) Is Nothing) Then
                RaiseEvent SalesShiftRowChanged(Me, New clsDtSalesShiftRowChangeEventArgs(CType(e.Row,clsDrSalesShift), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.SalesShiftRowChangingEvent) Is Nothing) Then
                RaiseEvent SalesShiftRowChanging(Me, New clsDtSalesShiftRowChangeEventArgs(CType(e.Row,clsDrSalesShift), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.SalesShiftRowDeletedEvent) Is Nothing) Then
                RaiseEvent SalesShiftRowDeleted(Me, New clsDtSalesShiftRowChangeEventArgs(CType(e.Row,clsDrSalesShift), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.SalesShiftRowDeletingEvent) Is Nothing) Then
                RaiseEvent SalesShiftRowDeleting(Me, New clsDtSalesShiftRowChangeEventArgs(CType(e.Row,clsDrSalesShift), e.Action))
            End If
        End Sub
        
        Public Sub RemoveSalesShiftRow(ByVal row As clsDrSalesShift)
            Me.Rows.Remove(row)
        End Sub
        
        Public Delegate Sub SalesShiftRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbSalesShift.clsDtSalesShiftRowChangeEventArgs)
        
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class clsDrSalesShift
        Inherits Global.System.Data.DataRow
        
        Private m_dtSalesShift As clsDtSalesShift
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtSalesShift = CType(Me.Table,clsDtSalesShift)
        End Sub
        
        Public Property fldSalesShiftID() As Long
            Get
                Return CType(Me(Me.m_dtSalesShift.fldSalesShiftIDColumn),Long)
            End Get
            Set
                Me(Me.m_dtSalesShift.fldSalesShiftIDColumn) = value
            End Set
        End Property
        
        Public Property fldSalesShiftOpenDate() As Date
            Get
                Return CType(Me(Me.m_dtSalesShift.fldSalesShiftOpenDateColumn),Date)
            End Get
            Set
                Me(Me.m_dtSalesShift.fldSalesShiftOpenDateColumn) = value
            End Set
        End Property
        
        Public Property fldSalesShiftCloseDate() As Date
            Get
                Return CType(Me(Me.m_dtSalesShift.fldSalesShiftCloseDateColumn),Date)
            End Get
            Set
                Me(Me.m_dtSalesShift.fldSalesShiftCloseDateColumn) = value
            End Set
        End Property
        
        Public Property fldSalesShiftClosed() As Boolean
            Get
                Return CType(Me(Me.m_dtSalesShift.fldSalesShiftClosedColumn),Boolean)
            End Get
            Set
                Me(Me.m_dtSalesShift.fldSalesShiftClosedColumn) = value
            End Set
        End Property
        
        Public Property fldSalesShiftComputerName() As String
            Get
                Return CType(Me(Me.m_dtSalesShift.fldSalesShiftComputerNameColumn),String)
            End Get
            Set
                Me(Me.m_dtSalesShift.fldSalesShiftComputerNameColumn) = value
            End Set
        End Property
        
        Public Property fldSalesShiftNote() As String
            Get
                Try 
                    Return CType(Me(Me.m_dtSalesShift.fldSalesShiftNoteColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSalesShiftNote' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtSalesShift.fldSalesShiftNoteColumn) = value
            End Set
        End Property
        
        Public Function IsfldSalesShiftNoteNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesShift.fldSalesShiftNoteColumn)
        End Function
        
        Public Sub SetfldSalesShiftNoteNull()
            Me(Me.m_dtSalesShift.fldSalesShiftNoteColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Property fldSalesShiftExported() As Boolean
            Get
                Try 
                    Return CType(Me(Me.m_dtSalesShift.fldSalesShiftExportedColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldSalesShiftExported' in table 'dtDataTable' is DBNul"& _ 
                            "l.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtSalesShift.fldSalesShiftExportedColumn) = value
            End Set
        End Property
        
        Public Function IsfldSalesShiftExportedNull() As Boolean
            Return Me.IsNull(Me.m_dtSalesShift.fldSalesShiftExportedColumn)
        End Function
        
        Public Sub SetfldSalesShiftExportedNull()
            Me(Me.m_dtSalesShift.fldSalesShiftExportedColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class clsDtSalesShiftRowChangeEventArgs
        Inherits Global.System.EventArgs
        
        Private eventRow As clsDrSalesShift
        
        Private eventAction As Global.System.Data.DataRowAction
        
        Public Sub New(ByVal row As clsDrSalesShift, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As clsDrSalesShift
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

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
Public Class clsDsSalesShift
    Inherits Global.System.Data.DataSet
    
    Private dtSalesShift As clsDbSalesShift.clsDtSalesShift
    
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("SalesShift")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbSalesShift.clsDtSalesShift(ds.Tables("SalesShift")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property SalesShift() As clsDbSalesShift.clsDtSalesShift
        Get
            Return Me.dtSalesShift
        End Get
    End Property
    
    <Global.System.ComponentModel.BrowsableAttribute(true),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As clsDsSalesShift = CType(MyBase.Clone,clsDsSalesShift)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("SalesShift")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbSalesShift.clsDtSalesShift(ds.Tables("SalesShift")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.dtSalesShift = CType(MyBase.Tables("SalesShift"),clsDbSalesShift.clsDtSalesShift)
        If initTable AndAlso (Not (Me.dtSalesShift) Is Nothing) Then
            Me.dtSalesShift.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub InitClass()
        Me.DataSetName = "SalesShift"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/SalesShift.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtSalesShift = New clsDbSalesShift.clsDtSalesShift()
        MyBase.Tables.Add(Me.dtSalesShift)
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Function ShouldSerializeSalesShift() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerStepThrough()>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsSalesShift = New clsDsSalesShift()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Try 
                Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0
                        
                        Do While ((s1.Position <> s1.Length)  _
                                    AndAlso (s1.ReadByte = s2.ReadByte))
                            
                            
                        Loop
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If
                    
                Loop
            Finally
                If (Not (s1) Is Nothing) Then
                    s1.Close
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close
                End If
            End Try
        End If
        xs.Add(dsSchema)
        Return type
    End Function
    
    Public Delegate Sub SalesShiftRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbSalesShift.clsDtSalesShiftRowChangeEventArgs)
End Class
