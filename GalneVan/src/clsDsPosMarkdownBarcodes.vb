' Wraps the single PosMarkdownBarcodes typed table in a typed DataSet and keeps its cached table
' reference in step with the Tables collection. The public constructor builds the table through
' InitClass. Deserialization, XML reading and cloning instead rebuild the schema, then call
' InitVars to re-fetch the table, and usually its column fields, by name. A handler on the Tables
' and Relations collections calls InitVars whenever something is removed, so PosMarkdownBarcodes
' becomes Nothing if the table is taken out. GetTypedDataSetSchema supplies the schema to XML
' schema tooling and adds it to a schema set only when no byte-identical copy is already there.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
Public Class clsDsPosMarkdownBarcodes
    Inherits Global.System.Data.DataSet

    ''' <summary>
    ''' Returned by the PosMarkdownBarcodes property and refreshed by InitVars. It can be Nothing
    ''' when a loaded schema held no table of that name.
    ''' </summary>
    Private dtPosMarkdownBarcodes As clsDbPosMarkdownBarcodes.clsDtPosMarkdownBarcodes

    ''' <summary>
    ''' Backing field for the overridden SchemaSerializationMode property. Clone copies it
    ''' explicitly.
    ''' </summary>
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' On the XML path the serialized schema text is stored under the "XmlSchema" key.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        ' With IncludeSchema, the schema is read into a scratch DataSet and its table is wrapped
        ' in the typed table class. The dataset-level settings are then copied, and Merge brings
        ' in any other tables before InitVars rebinds. Otherwise the schema is read straight into
        ' this dataset.
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("PosMarkdownBarcodes")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosMarkdownBarcodes.clsDtPosMarkdownBarcodes(ds.Tables("PosMarkdownBarcodes")))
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
        ' Row data is loaded only after the schema is in place, because the rows need their tables
        ' and columns to exist.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property PosMarkdownBarcodes() As clsDbPosMarkdownBarcodes.clsDtPosMarkdownBarcodes
        Get
            ' Can be Nothing if the table was removed or never present in a loaded schema.
            Return Me.dtPosMarkdownBarcodes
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
            ' The Tables and Relations shadows only add designer attributes; they return the base
            ' collections unchanged.
            Return MyBase.Tables
        End Get
    End Property

    <Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function Clone() As Global.System.Data.DataSet
        ' The base clone copies the schema into a new typed instance. InitVars then points the
        ' copy's field at its own table and columns. The mode is copied by hand because it lives
        ' in this class's private field.
        Dim cln As clsDsPosMarkdownBarcodes = CType(MyBase.Clone,clsDsPosMarkdownBarcodes)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' Returning False here, and for Relations below, keeps the designer from writing the
        ' Tables and Relations collections out as separate content.
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("PosMarkdownBarcodes")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosMarkdownBarcodes.clsDtPosMarkdownBarcodes(ds.Tables("PosMarkdownBarcodes")))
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

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        ' The schema is written to memory, and the stream is rewound to 0 so that XmlSchema.Read
        ' starts at the beginning instead of at the end of what was just written.
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Friend Overloads Sub InitVars()
        ' The parameterless form also rebinds the table's column fields, which most callers need
        ' after the schema has been rebuilt.
        Me.InitVars(true)
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' The table is found by name. A missing table yields Nothing, and the cast throws if a
        ' table of that name is not the typed class.
        Me.dtPosMarkdownBarcodes = CType(MyBase.Tables("PosMarkdownBarcodes"),clsDbPosMarkdownBarcodes.clsDtPosMarkdownBarcodes)
        If (initTable = true) Then
            If (Not (Me.dtPosMarkdownBarcodes) Is Nothing) Then
                Me.dtPosMarkdownBarcodes.InitVars
            End If
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitClass()
        Me.DataSetName = "PosMarkdownBarcodes"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosMarkdownBarcodes.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtPosMarkdownBarcodes = New clsDbPosMarkdownBarcodes.clsDtPosMarkdownBarcodes()
        MyBase.Tables.Add(Me.dtPosMarkdownBarcodes)
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Private Function ShouldSerializePosMarkdownBarcodes() As Boolean
        ' Returning False keeps the designer from serializing the PosMarkdownBarcodes property
        ' itself.
        Return false
    End Function

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals cause a rebind. Adding a table does not update the cached reference; that
        ' happens only when InitVars is called from elsewhere.
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsPosMarkdownBarcodes = New clsDsPosMarkdownBarcodes()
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
                    ' s2 is reused for each candidate, so it is emptied before each write. s1
                    ' holds this dataset's schema once.
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        ' A byte is read from each stream until the first mismatch or the end of
                        ' s1. For two 1200-byte schemas that differ at byte 500, the loop stops
                        ' with s1.Position at 501, so the check below fails and the next candidate
                        ' is tried.
                        Do While ((s1.Position <> s1.Length)  _
                                    AndAlso (s1.ReadByte = s2.ReadByte))


                        Loop
                        ' The lengths are already equal, so reaching the end of s1 means every
                        ' byte matched, and the existing schema is reused without being added
                        ' again.
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If

                Loop
            Finally
                ' Finally closes both streams on the early return as well as after the loop.
                If (Not (s1) Is Nothing) Then
                    s1.Close
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close
                End If
            End Try
        End If
        ' Reached when the namespace is absent or no candidate matched byte for byte, so repeated
        ' calls with the same set do not add duplicates.
        xs.Add(dsSchema)
        Return type
    End Function

    Public Delegate Sub PosMarkdownBarcodesRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosMarkdownBarcodes.clsDtPosMarkdownBarcodesRowChangeEventArgs)
End Class
