''' <summary>
''' A typed DataSet that holds one table, "PosPriceBreakQuantity", as a
''' clsDbPosPriceBreakQuantity.clsDtPosPriceBreakQuantity and exposes it through a cached field. A
''' new instance builds that table in InitClass. Deserialization and ReadXmlSerializable rebuild the
''' tables from a schema plus data, then call InitVars to point the field at the typed table again.
''' InitVars must run only after the table is in Tables, and SchemaChanged re-runs it whenever a
''' table or relation is removed, so the field never keeps a table the set no longer holds.
''' </summary>
Public Class clsDsPosPriceBreakQuantity
    Inherits System.Data.DataSet

    ''' <summary>
    ''' Cached typed reference refreshed by InitVars. It is Nothing whenever Tables has no entry
    ''' named "PosPriceBreakQuantity".
    ''' </summary>
    Private dtPosPriceBreakQuantity As clsDbPosPriceBreakQuantity.clsDtPosPriceBreakQuantity
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        ' The same handler watches both collections, so removing a table or a relation makes
        ' SchemaChanged re-bind the cached field.
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Passing false tells the base not to build the schema itself, because the code below
        ' builds it from the serialized data.
        MyBase.New(info, context, false)
        ' When the payload is binary, only the field is re-bound. InitVars(false) skips the
        ' table's own InitVars.
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The XML path needs the schema text stored under the key "XmlSchema" in the serialization
        ' info.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As System.Data.DataSet = New System.Data.DataSet
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            ' The table is wrapped in the typed class only if the schema defines it. The Merge
            ' below still brings in any other tables as plain DataTables.
            If (Not (ds.Tables("PosPriceBreakQuantity")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosPriceBreakQuantity.clsDtPosPriceBreakQuantity(ds.Tables("PosPriceBreakQuantity")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Merge with MissingSchemaAction.Add copies the scratch set's remaining tables and
            ' columns into this instance, and preserveChanges is false.
            Me.Merge(ds, false, System.Data.MissingSchemaAction.Add)
            ' The field is re-bound only after Merge, so it points at the typed table that was
            ' just added.
            Me.InitVars
        Else
            Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Row data is loaded from info only after the schema exists, so the rows have columns to
        ' fill.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <System.ComponentModel.Browsable(false)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property PosPriceBreakQuantity() As clsDbPosPriceBreakQuantity.clsDtPosPriceBreakQuantity
        Get
            Return Me.dtPosPriceBreakQuantity
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(true)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden, together with ShouldSerializeTables returning false, keeps the designer from writing
    ''' the collections out. The schema itself defines the table.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Overrides Function Clone() As System.Data.DataSet
        ' The clone has its own table instances, so InitVars points the clone's field at them
        ' rather than at this set's table. The serialization mode is copied explicitly.
        Dim cln As clsDsPosPriceBreakQuantity = CType(MyBase.Clone,clsDsPosPriceBreakQuantity)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
        ' With IncludeSchema, Reset clears this instance, and then the XML is read into a scratch
        ' DataSet and merged in, the same as the deserializing constructor.
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As System.Data.DataSet = New System.Data.DataSet
            ds.ReadXml(reader)
            If (Not (ds.Tables("PosPriceBreakQuantity")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosPriceBreakQuantity.clsDtPosPriceBreakQuantity(ds.Tables("PosPriceBreakQuantity")))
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
            ' With ExcludeSchema, the XML is read straight into the schema this instance already
            ' has.
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        ' The stream must be rewound after writing, otherwise XmlSchema.Read would start at the
        ' end and find nothing.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' This returns Nothing if the table is absent. It throws InvalidCastException if a table
        ' of that name is not the typed class.
        Me.dtPosPriceBreakQuantity = CType(MyBase.Tables("PosPriceBreakQuantity"),clsDbPosPriceBreakQuantity.clsDtPosPriceBreakQuantity)
        If (initTable = true) Then
            If (Not (Me.dtPosPriceBreakQuantity) Is Nothing) Then
                Me.dtPosPriceBreakQuantity.InitVars
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        Me.DataSetName = "PosPriceBreakQuantity"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosPriceBreakQuantity.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtPosPriceBreakQuantity = New clsDbPosPriceBreakQuantity.clsDtPosPriceBreakQuantity
        MyBase.Tables.Add(Me.dtPosPriceBreakQuantity)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializePosPriceBreakQuantity() As Boolean
        Return false
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals re-bind the field. Add and Refresh actions are ignored.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        ' A fresh instance supplies the namespace and the schema that are published for this set.
        Dim ds As clsDsPosPriceBreakQuantity = New clsDsPosPriceBreakQuantity
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' If the set already has schemas for this target namespace, each is compared byte for byte
        ' with this one, so an identical schema is not added twice.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream
            Try 
                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current,System.Xml.Schema.XmlSchema)
                    ' s2 is emptied before each candidate is written, so a shorter candidate does
                    ' not leave bytes from an earlier one.
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Lengths must match first. For example, two 1200-byte serializations are then
                    ' read in step, and if all 1200 pairs match, s1.Position reaches 1200 and the
                    ' schema counts as present.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0
                        
                        ' Both streams advance one byte per test, so a mismatch stops the loop
                        ' with s1.Position below s1.Length.
                        Do While ((s1.Position <> s1.Length)  _
                                    AndAlso (s1.ReadByte = s2.ReadByte))
                            
                        Loop
                        If (s1.Position = s1.Length) Then
                            ' An identical schema is already in the set, so the type is returned
                            ' without adding a duplicate.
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
        ' This is reached when the namespace is new or no byte-identical schema was found, so this
        ' schema is added to the set.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' This is the signature for handlers of row-change events raised with the typed table's
    ''' row-change event args.
    ''' </summary>
    Public Delegate Sub PosPriceBreakQuantityRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosPriceBreakQuantity.clsDtPosPriceBreakQuantityRowChangeEventArgs)
End Class
