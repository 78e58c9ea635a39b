' Wraps one table of kit item exclusions in a DataSet subclass that can be built new, deserialized
' from a SerializationInfo, or read from XML. Every build or load path ends by calling InitVars.
' InitVars looks up the table named PosKitItemExclude in the base Tables collection and caches it
' in the field that the PosKitItemExclude property returns. SchemaChanged is attached to both the
' Tables and Relations collections and repeats that lookup after any removal.
' GetTypedDataSetSchema adds this dataset's schema to a caller's schema set only when an identical
' schema is not already there.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml

Public Class clsDsPosKitItemExclude
    Inherits DataSet

    ''' <summary>
    ''' Cached typed table, refreshed by InitVars; it is Nothing whenever the base Tables collection
    ''' holds no table named PosKitItemExclude.
    ''' </summary>
    Private dtPosKitItemExclude As clsDbPosKitItemExclude.clsDtPosKitItemExclude

    ''' <summary>
    ''' Backs the overridden SchemaSerializationMode property; with IncludeSchema the serialized
    ''' data carries the schema, which the deserializing constructor and ReadXmlSerializable then
    ''' look for.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        ' InitClass runs between BeginInit and EndInit, so the table is added and the properties
        ' are set as one initialization.
        Me.BeginInit()
        Me.InitClass()
        ' The handler is attached only after InitClass has added the table, and it reacts only to
        ' removals.
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = _
             AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' False tells the base constructor not to build the schema itself, leaving that to the
        ' branches below.
        MyBase.New(info, context, False)
        ' For binary data the base constructor has already restored the tables, so only the cached
        ' field is re-read; InitVars(False) skips the table's own InitVars.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The schema arrives as an XML string stored under the key XmlSchema.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            ' The schema is first loaded into a scratch DataSet so that its table can be wrapped
            ' in the typed table class before everything else is merged in.
            Dim ds As New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("PosKitItemExclude")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosKitItemExclude.clsDtPosKitItemExclude(ds.Tables("PosKitItemExclude")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' MissingSchemaAction.Add brings across any tables or columns in the schema that are
            ' not already present.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Row data is read from info only after the schema is in place.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <System.ComponentModel.Browsable(False), _
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property PosKitItemExclude() As clsDbPosKitItemExclude.clsDtPosKitItemExclude
        Get
            Return Me.dtPosKitItemExclude
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(True), _
     System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Overrides Function Clone() As DataSet
        ' InitVars points the copy's cached field at the copy's own table, and the schema mode is
        ' carried over from this instance.
        Dim cln As clsDsPosKitItemExclude = CType(MyBase.Clone, clsDsPosKitItemExclude)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' Returning False keeps a designer from writing the Tables collection out; the same holds
        ' for Relations below.
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        ' Mirrors the deserializing constructor but reads from an XmlReader. Reset clears the
        ' table that InitClass created, so the table from the reader does not collide with it.
        If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("PosKitItemExclude")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosKitItemExclude.clsDtPosKitItemExclude(ds.Tables("PosKitItemExclude")))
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        ' The schema is written to memory and parsed back into an XmlSchema object; Position is
        ' set to 0 so that parsing starts at the first byte written.
        Dim stream As New System.IO.MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' CType gives Nothing when no such table exists, and throws if a table with that name is
        ' not the typed class.
        Me.dtPosKitItemExclude = CType(MyBase.Tables("PosKitItemExclude"), clsDbPosKitItemExclude.clsDtPosKitItemExclude)
        If (initTable = True) Then
            If (Not (Me.dtPosKitItemExclude) Is Nothing) Then
                Me.dtPosKitItemExclude.InitVars()
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        Me.DataSetName = "PosKitItemExclude"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosKitItemExclude.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
        ' Creates and adds the instance's typed table, which the cached field then refers to.
        Me.dtPosKitItemExclude = New clsDbPosKitItemExclude.clsDtPosKitItemExclude()
        MyBase.Tables.Add(Me.dtPosKitItemExclude)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializePosKitItemExclude() As Boolean
        ' False keeps a designer from writing the PosKitItemExclude property out.
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals matter here: once a table is removed, the cached field could refer to a
        ' detached table, so it is looked up again.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        ' A fresh instance supplies both the namespace and the schema.
        Dim ds As New clsDsPosKitItemExclude()
        Dim type As New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As New System.Xml.Schema.XmlSchemaSequence()
        ' The returned type is a sequence holding one wildcard element in the dataset's namespace;
        ' the full schema goes into xs instead.
        Dim any As New System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' When xs already holds schemas for this target namespace, each one is serialized and
        ' compared byte for byte with this dataset's schema, and an exact match returns early so
        ' no duplicate is added.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As New System.IO.MemoryStream()
            Dim s2 As New System.IO.MemoryStream()
            Try
                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
                    ' s2 is emptied before each candidate is written, so its length reflects that
                    ' schema alone.
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        ' Advances while the bytes agree; if s1 reaches its end, every byte
                        ' matched.
                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))


                        Loop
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
        ' Reached when the namespace is absent from xs or no stored schema matched exactly.
        xs.Add(dsSchema)
        Return type
    End Function

    Public Delegate Sub PosKitItemExcludeRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosKitItemExclude.clsDtPosKitItemExcludeRowChangeEventArgs)

End Class
