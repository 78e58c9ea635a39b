' Defines a typed DataSet that holds one table named "PosTillCountDenominations", along with an
' event-argument class that pairs a row of that table with the DataRowAction applied to it. Each
' constructor, Clone and ReadXmlSerializable builds or restores the table and then calls InitVars,
' which re-reads the table from the Tables collection into a cached field. The SchemaChanged
' handler repeats that refresh whenever a table or relation is removed. Deserialization takes one
' of two routes: a binary route that only refreshes the cached field, or an XML route that parses
' the stored schema text first. GetTypedDataSetSchema adds this set's schema to a schema set
' unless a byte-identical schema is already there.
Partial Public NotInheritable Class clsDbPosTillCountDenominations
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class clsDtPosTillCountDenominationsRowChangeEventArgs
        Inherits EventArgs
        
        ''' <summary>
        ''' The row the event concerns; set only by the constructor, since no property writes it.
        ''' </summary>
        Private eventRow As clsDrPosTillCountDenominations
        
        ''' <summary>
        ''' What happened to the row, such as Add, Change or Delete.
        ''' </summary>
        Private eventAction As DataRowAction
        
        ''' <summary>
        ''' Both arguments are stored as given with no check, so Row can be Nothing if a caller
        ''' passes Nothing.
        ''' </summary>
        Public Sub New(ByVal row As clsDrPosTillCountDenominations, ByVal action As DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As clsDrPosTillCountDenominations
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

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
Public Class clsDsPosTillCountDenominations
    Inherits DataSet
    
    ''' <summary>
    ''' Cached reference to the table named "PosTillCountDenominations"; InitVars refreshes it, and
    ''' it is Nothing whenever the set holds no table by that name.
    ''' </summary>
    Private dtPosTillCountDenominations As clsDbPosTillCountDenominations.clsDtPosTillCountDenominations
    
    ''' <summary>
    ''' Backing field for the overridden SchemaSerializationMode; it starts as IncludeSchema and
    ''' Clone copies it explicitly.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
    
    ''' <summary>
    ''' InitClass runs between BeginInit and EndInit. The removal handlers are attached afterwards,
    ''' so later removals keep the cached table field in step.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    ''' <summary>
    ''' Deserialization constructor. False tells the base DataSet not to build the schema itself,
    ''' because the branches below do that.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        ' In binary form the base has already restored the tables, so only the field is re-cached;
        ' passing false skips the table's own InitVars.
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' XML route: the schema travels as text under the "XmlSchema" entry and must be parsed
        ' before any data can be loaded.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        ' With the schema included, it is parsed into a plain DataSet first. The named table is
        ' wrapped in the typed table class, set-level properties are copied, and Merge with
        ' MissingSchemaAction.Add brings in any other tables or columns.
        If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("PosTillCountDenominations")) Is Nothing) Then
                Me.Tables.Add(New clsDbPosTillCountDenominations.clsDtPosTillCountDenominations(ds.Tables("PosTillCountDenominations")))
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
            ' With the schema excluded, the stored schema text is read straight into this
            ' instance.
            Me.ReadXmlSchema(New Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Loads the serialized data, so it has to come after the schema steps above.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <System.ComponentModel.BrowsableAttribute(false),  _
     System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property PosTillCountDenominations() As clsDbPosTillCountDenominations.clsDtPosTillCountDenominations
        Get
            ' Can return Nothing if the table was removed or absent after deserialization.
            Return Me.dtPosTillCountDenominations
        End Get
    End Property
    
    ''' <summary>
    ''' Callers can switch this to ExcludeSchema; the read paths check the mode before deciding how
    ''' to rebuild.
    ''' </summary>
    <System.ComponentModel.BrowsableAttribute(true),  _
     System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    ''' <summary>
    ''' Hidden from designer serialization so that the designer does not write out the table
    ''' collection.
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
    
    ''' <summary>
    ''' Rebuilds the default schema through InitClass, wrapped in BeginInit and EndInit like the
    ''' public constructor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    ''' <summary>
    ''' The base Clone yields an instance of this class, but its cached field must be re-pointed at
    ''' the clone's own table. The mode is set explicitly afterwards.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Overrides Function Clone() As DataSet
        Dim cln As clsDsPosTillCountDenominations = CType(MyBase.Clone,clsDsPosTillCountDenominations)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    ''' <summary>
    ''' Returning False keeps the Tables collection out of designer-generated serialization code.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    ''' <summary>
    ''' Returning False keeps the Relations collection out of designer-generated serialization code.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    ''' <summary>
    ''' Reset clears the existing contents first, so the wrap-and-merge steps below start from an
    ''' empty set, mirroring the deserialization constructor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("PosTillCountDenominations")) Is Nothing) Then
                Me.Tables.Add(New clsDbPosTillCountDenominations.clsDtPosTillCountDenominations(ds.Tables("PosTillCountDenominations")))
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
    
    ''' <summary>
    ''' Writes the schema into a memory stream and rewinds to position 0 so that XmlSchema.Read
    ''' parses from the start rather than from the end.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Protected Overrides Function GetSchemaSerializable() As Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Me.WriteXmlSchema(New Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Xml.Schema.XmlSchema.Read(New Xml.XmlTextReader(stream), Nothing)
    End Function
    
    ''' <summary>
    ''' Shorthand for InitVars(True), which also initialises the table.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' The lookup is by name and gives Nothing when the table is missing. CType throws
        ' InvalidCastException if a table by that name exists but is not the typed table class.
        Me.dtPosTillCountDenominations = CType(MyBase.Tables("PosTillCountDenominations"),clsDbPosTillCountDenominations.clsDtPosTillCountDenominations)
        ' Passing False skips the table's own InitVars; the binary deserialization route relies on
        ' this.
        If (initTable = true) Then
            If (Not (Me.dtPosTillCountDenominations) Is Nothing) Then
                Me.dtPosTillCountDenominations.InitVars
            End If
        End If
    End Sub
    
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Private Sub InitClass()
        ' The data set name matches the table name that InitVars looks up.
        Me.DataSetName = "PosTillCountDenominations"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosTillCountDenominations.xsd"
        Me.EnforceConstraints = true
        ' Goes through the overridden property, so it sets the backing field declared above.
        Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
        Me.dtPosTillCountDenominations = New clsDbPosTillCountDenominations.clsDtPosTillCountDenominations()
        Me.Tables.Add(Me.dtPosTillCountDenominations)
    End Sub
    
    ''' <summary>
    ''' Always False, so the PosTillCountDenominations property is never written by designer
    ''' serialization.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Private Function ShouldSerializePosTillCountDenominations() As Boolean
        Return false
    End Function
    
    ''' <summary>
    ''' Only removals trigger a refresh; additions are ignored, so code that adds a table must call
    ''' InitVars itself.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
    
    ''' <summary>
    ''' Returns a complex type whose sequence is a single xs:any in this set's namespace, and makes
    ''' sure the full schema is present in xs.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Xml.Schema.XmlSchemaSet) As Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsPosTillCountDenominations = New clsDsPosTillCountDenominations()
        Dim type As Xml.Schema.XmlSchemaComplexType = New Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Xml.Schema.XmlSchemaSequence = New Xml.Schema.XmlSchemaSequence()
        Dim any As Xml.Schema.XmlSchemaAny = New Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' If the namespace is already registered, each schema in it is compared byte for byte with
        ' this one, and an identical copy means nothing is added.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Try 
                Dim schema As Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current,Xml.Schema.XmlSchema)
                    ' SetLength(0) empties s2 so the same stream can be reused for each candidate
                    ' schema.
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Schemas of different lengths cannot match, so the byte comparison runs only
                    ' when the lengths are equal.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0
                        
                        ' Stops at the end or at the first differing byte. For example, with two
                        ' 10-byte streams that differ at the fourth byte, the loop reads that
                        ' pair, the bytes differ, and s1.Position is left at 4 rather than 10, so
                        ' there is no match.
                        Do While ((s1.Position <> s1.Length)  _
                                    AndAlso (s1.ReadByte = s2.ReadByte))
                            
                            
                        Loop
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If
                    
                Loop
            Finally
                ' Runs even when Return leaves early from inside the loop, so both streams are
                ' closed on every path.
                If (Not (s1) Is Nothing) Then
                    s1.Close
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close
                End If
            End Try
        End If
        ' Reached when the namespace is new or no identical schema was found.
        xs.Add(dsSchema)
        Return type
    End Function
    
    ''' <summary>
    ''' Handler signature for row-change events, carrying the row and action through the
    ''' event-argument class.
    ''' </summary>
    Public Delegate Sub PosTillCountDenominationsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosTillCountDenominations.clsDtPosTillCountDenominationsRowChangeEventArgs)
End Class
