' Wraps the typed table in a DataSet subclass and keeps a cached reference to it that must be
' refreshed whenever the set's tables change. A fresh instance builds the table through InitClass.
' Deserialization takes one of two paths: with binary data it rebinds to the tables the base
' already restored, and otherwise it reads the embedded XML schema, wraps the named table in the
' typed class, merges and rebinds. ReadXmlSerializable follows the same wrap-merge-rebind path.
' SchemaChanged rebinds after any table or relation removal. GetTypedDataSetSchema publishes this
' set's schema into a schema set while skipping one already present.
Option Strict Off
Option Explicit On

Public Class clsDsTRANSACTIONSTATE
    Inherits DataSet
    
    ''' <summary>
    ''' Cached typed table. It is Nothing after deserialization or XML reading when the incoming
    ''' schema has no table of that name.
    ''' </summary>
    Private dtTRANSACTIONSTATE As clsDbTRANSACTIONSTATE.clsDtTRANSACTIONSTATE
    
    ''' <summary>
    ''' Starts as IncludeSchema; Clone carries the current value over to the copy.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            ' With binary data the base has already rebuilt the typed table, and that table's own
            ' deserialization constructor has bound its columns. InitVars(False) therefore only
            ' refreshes the set's cached reference.
            Me.InitVars(false)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' XML path: the schema text is read from the "XmlSchema" entry of the serialization info.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            ' The schema goes into a plain DataSet first. Only its table of the expected name is
            ' wrapped in the typed class, and dataset-level settings are copied across before
            ' merging.
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("TRANSACTIONSTATE")) Is Nothing) Then
                Me.Tables.Add(New clsDbTRANSACTIONSTATE.clsDtTRANSACTIONSTATE(ds.Tables("TRANSACTIONSTATE")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' The Merge, with preserveChanges False and MissingSchemaAction.Add, adds the source
            ' columns to the typed table, which has none yet. InitVars then binds the column
            ' fields.
            Me.Merge(ds, false, System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXmlSchema(New System.Xml.XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Loads the row data only after the schema is in place.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Me.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <System.ComponentModel.Browsable(false),  _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property TRANSACTIONSTATE() As clsDbTRANSACTIONSTATE.clsDtTRANSACTIONSTATE
        Get
            Return Me.dtTRANSACTIONSTATE
        End Get
    End Property
    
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
    
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Public Overrides Function Clone() As DataSet
        ' Base Clone copies the schema into a new instance. InitVars rebinds the copy's cached
        ' table and its column fields.
        Dim cln As clsDsTRANSACTIONSTATE = CType(MyBase.Clone,clsDsTRANSACTIONSTATE)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
            ' Reset drops the current tables, so the typed table is rebuilt from the incoming XML.
            ' If that XML has no table of the expected name, the cached reference ends up Nothing.
            Me.Reset
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("TRANSACTIONSTATE")) Is Nothing) Then
                Me.Tables.Add(New clsDbTRANSACTIONSTATE.clsDtTRANSACTIONSTATE(ds.Tables("TRANSACTIONSTATE")))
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
            ' Without an included schema the data is read into the existing schema, then the
            ' cached fields are rebound.
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        ' Writes the schema into memory. The stream is then rewound to 0 so the reader starts at
        ' the beginning rather than at the end just written.
        Me.WriteXmlSchema(New System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Friend Overloads Sub InitVars()
        ' Rebinds both the set's table reference and that table's column fields.
        Me.InitVars(true)
    End Sub
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' The lookup is by name: a missing table gives Nothing and skips the table-level
        ' rebinding, while a same-named table that is not the typed class makes the cast throw.
        Me.dtTRANSACTIONSTATE = CType(MyBase.Tables("TRANSACTIONSTATE"),clsDbTRANSACTIONSTATE.clsDtTRANSACTIONSTATE)
        If (initTable = true) Then
            If (Not (Me.dtTRANSACTIONSTATE) Is Nothing) Then
                Me.dtTRANSACTIONSTATE.InitVars
            End If
        End If
    End Sub
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub InitClass()
        Me.DataSetName = "TRANSACTIONSTATE"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/TRANSACTIONSTATE.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
        Me.dtTRANSACTIONSTATE = New clsDbTRANSACTIONSTATE.clsDtTRANSACTIONSTATE()
        Me.Tables.Add(Me.dtTRANSACTIONSTATE)
    End Sub
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Private Function ShouldSerializeTRANSACTIONSTATE() As Boolean
        Return false
    End Function
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals trigger rebinding, so the cached field does not keep pointing at a removed
        ' table; additions are picked up by the explicit InitVars calls elsewhere.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
    
    <System.Diagnostics.DebuggerStepThrough()>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsTRANSACTIONSTATE = New clsDsTRANSACTIONSTATE()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Try 
                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current,System.Xml.Schema.XmlSchema)
                    ' Truncates s2 for each candidate so bytes from a previous candidate cannot
                    ' remain.
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Only candidates with the same byte length are compared. The loop stops when
                    ' s1 reaches its end or a byte pair differs, and ending at s1's end is treated
                    ' as a match. For example, two 500-byte streams equal throughout leave
                    ' s1.Position at 500, and the type is returned without adding the schema.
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
                ' The Finally block closes both streams on every exit, including the early Return
                ' on a match.
                If (Not (s1) Is Nothing) Then
                    s1.Close
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close
                End If
            End Try
        End If
        ' Reached when the namespace is absent from xs or no registered schema matched.
        xs.Add(dsSchema)
        Return type
    End Function
    
    Public Delegate Sub TRANSACTIONSTATERowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbTRANSACTIONSTATE.clsDtTRANSACTIONSTATERowChangeEventArgs)
    
End Class
