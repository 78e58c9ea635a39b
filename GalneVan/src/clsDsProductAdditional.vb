''' <summary>
''' A typed DataSet that holds one table named "ProductAdditional", of type
''' clsDbProductAdditional.clsDtProductAdditional, and keeps the field dtProductAdditional pointing
''' at whatever instance of that table the base Tables collection currently holds. The constructors
''' and the XML read path build or rebuild the table, then call InitVars to refresh that field.
''' SchemaChanged also refreshes the field whenever a table or relation is removed. Serialization
''' carries the XML schema with the data by default, and GetTypedDataSetSchema adds that schema to a
''' schema set only when no byte-identical copy is already there.
''' </summary>
Public Class clsDsProductAdditional
    Inherits Global.System.Data.DataSet
    ''' <summary>
    ''' Cached typed reference to the table; it becomes Nothing when no table named
    ''' "ProductAdditional" is in Tables at the time InitVars runs.
    ''' </summary>
    Private dtProductAdditional As clsDbProductAdditional.clsDtProductAdditional
    ''' <summary>
    ''' Starts as IncludeSchema, and Clone copies the current value to the new instance.
    ''' </summary>
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema

<Global.System.Diagnostics.DebuggerStepThrough()>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        ' One handler serves both collections, and it acts only on removals, so the table added by
        ' InitClass above does not trigger it.
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub

<Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        ' Passing false to the base leaves schema construction to the code below instead of the
        ' base constructor.
        MyBase.New(info, context, false)
        ' In the binary format the base has already restored the tables, so only the field is
        ' re-cached; InitVars(false) does not re-initialize the table's own members.
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The serialized state holds the schema as XML text under the key "XmlSchema".
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        ' With an included schema, the schema is first loaded into a plain DataSet so that its
        ' ProductAdditional table can be wrapped in the typed table class before anything else is
        ' merged in.
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            ' When the schema has no such table, no typed table is added, and the Merge below adds
            ' whatever tables the schema does have as plain DataTables.
            If (Not (ds.Tables("ProductAdditional")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbProductAdditional.clsDtProductAdditional(ds.Tables("ProductAdditional")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Merge runs after the typed table is added, so the typed instance receives the
            ' matching schema instead of a plain copy being created.
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        ' Row data is read only after the schema above is in place.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

<Global.System.ComponentModel.Browsable(false),  _
 Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property ProductAdditional() As clsDbProductAdditional.clsDtProductAdditional
        Get
            ' May return Nothing, for example after a remove from Tables or a read whose schema
            ' lacked the table.
            Return Me.dtProductAdditional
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
        ' The base clone copies the schema, and InitVars then points the clone's field at the
        ' clone's own table instead of this instance's table.
        Dim cln As clsDsProductAdditional = CType(MyBase.Clone,clsDsProductAdditional)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

<Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' Returning false keeps tables out of separate designer serialization, because the schema
        ' already describes them.
        Return false
    End Function

<Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function

<Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        ' The mode is read from the incoming XML, not from this instance's SchemaSerializationMode
        ' property.
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset clears the existing tables first, so adding the typed table below does not
            ' collide with the one InitClass already created.
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("ProductAdditional")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbProductAdditional.clsDtProductAdditional(ds.Tables("ProductAdditional")))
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
            ' Without an embedded schema, data is read into the existing schema, and then the
            ' cached field is refreshed.
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub

<Global.System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        ' Rewinding is required: after writing, the stream sits at its end and XmlSchema.Read
        ' would find nothing to parse.
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function

<Global.System.Diagnostics.DebuggerStepThrough()>  _
    Friend Overloads Sub InitVars()
        ' The parameterless form also re-initializes the table's own members.
        Me.InitVars(true)
    End Sub

<Global.System.Diagnostics.DebuggerStepThrough()>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' The lookup yields Nothing when no table has that name, which leaves the field unset.
        Me.dtProductAdditional = CType(MyBase.Tables("ProductAdditional"),clsDbProductAdditional.clsDtProductAdditional)
        If (initTable = true) Then
            If (Not (Me.dtProductAdditional) Is Nothing) Then
                Me.dtProductAdditional.InitVars
            End If
        End If
    End Sub

<Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub InitClass()
        ' The name ProductAdditional here matches the table name that the lookups in InitVars and
        ' the read paths rely on.
        Me.DataSetName = "ProductAdditional"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/ProductAdditional.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        ' A new table is created on each call, so callers run this only on an instance with no
        ' tables yet, as the constructor and InitializeDerivedDataSet do.
        Me.dtProductAdditional = New clsDbProductAdditional.clsDtProductAdditional()
        MyBase.Tables.Add(Me.dtProductAdditional)
    End Sub

<Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Function ShouldSerializeProductAdditional() As Boolean
        ' Returning false keeps the ProductAdditional property out of designer serialization.
        Return false
    End Function

<Global.System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals matter: removing the table leaves the field pointing at a detached table
        ' until InitVars sets it to Nothing.
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub

<Global.System.Diagnostics.DebuggerStepThrough()>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        ' A throwaway instance, used only to obtain the default namespace and schema.
        Dim ds As clsDsProductAdditional = New clsDsProductAdditional()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        ' The returned type is a sequence of any element from this DataSet's namespace, so the
        ' concrete layout comes from the schema added to xs.
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' Before adding, each schema already registered under the same target namespace is
        ' compared with this schema byte for byte.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Try 
                Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                    ' s2 is truncated and reused for each candidate schema, while s1 keeps this
                    ' schema's bytes throughout.
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Schemas of different length cannot match, so the byte scan is skipped; for
                    ' example, 2048 bytes against 2050 bytes moves on to the next candidate at
                    ' once.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0
                        
                        ' The scan stops at the first differing byte, so s1 reaches its end only
                        ' when every byte matched.
                        Do While ((s1.Position <> s1.Length)  _
                                    AndAlso (s1.ReadByte = s2.ReadByte))
                            
                            
                        Loop
                        ' An identical schema is already in xs, so the type is returned without
                        ' adding a duplicate.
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
        ' Reached when xs has no schema for that namespace or none is byte-identical to this one.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' Signature for handlers of row-change events raised with the ProductAdditional table's event
    ''' arguments.
    ''' </summary>
    Public Delegate Sub ProductAdditionalRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbProductAdditional.clsDtProductAdditionalRowChangeEventArgs)
End Class
