' Provides a typed DataSet holding a single price-break table named "PosPriceBreak" and keeps its
' typed field pointing at whatever table of that name is in Tables. A new instance goes through
' InitClass, which creates and adds the table. The serialization constructor and
' ReadXmlSerializable rebuild the set from an incoming schema and then call InitVars to re-bind
' the field. A handler on the Tables and Relations collections calls InitVars whenever something
' is removed. GetTypedDataSetSchema exposes the set's schema to XML schema consumers and adds it
' to a schema set only if an identical schema is not already there.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Runtime.Serialization
Imports System.IO
Imports System.Data
Imports System.Xml.Schema
Imports System.ComponentModel


Public Class clsDsPosPriceBreak
    Inherits DataSet

    Public Delegate Sub PosPriceBreakRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosPriceBreak.clsDtPosPriceBreakRowChangeEventArgs)


    Private dtPosPriceBreak As clsDbPosPriceBreak.clsDtPosPriceBreak
    ''' <summary>
    ''' Defaults to IncludeSchema. The overriding property below just stores this field, and
    ''' InitClass sets it again.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema

    <System.Diagnostics.DebuggerStepThrough()> _
           Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
      Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, False)
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Exit Sub
        End If
        ' Otherwise the schema arrives as an XML string under "XmlSchema". With IncludeSchema it
        ' is loaded into a scratch DataSet, its PosPriceBreak table is wrapped in the typed table
        ' class, the set-level properties are copied, and the rest is merged in with
        ' MissingSchemaAction.Add. With ExcludeSchema the schema is read straight into this set.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New StringReader(strSchema)))
            If (Not (ds.Tables("PosPriceBreak")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosPriceBreak.clsDtPosPriceBreak(ds.Tables("PosPriceBreak")))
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
            Me.ReadXmlSchema(New XmlTextReader(New StringReader(strSchema)))
        End If
        ' Data is loaded only after the schema is in place, so the rows have the typed table's
        ' columns to land in.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    ''' <summary>
    ''' Returns the cached field rather than looking the table up by name, and InitVars keeps that
    ''' field in step with Tables.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
           Public ReadOnly Property PosPriceBreak() As clsDbPosPriceBreak.clsDtPosPriceBreak
        Get
            Return Me.dtPosPriceBreak
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(True), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
        Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Shadowed only to hide Tables and Relations from designer serialization; both return the base
    ''' collections unchanged.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As DataTableCollection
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
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
           Public Overrides Function Clone() As DataSet
        ' After the base copy, InitVars re-binds the typed field to the cloned table. The
        ' serialization mode is then copied explicitly so the clone keeps this set's setting.
        Dim cln As clsDsPosPriceBreak = CType(MyBase.Clone(), clsDsPosPriceBreak)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
           Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
           Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
           Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("PosPriceBreak")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbPosPriceBreak.clsDtPosPriceBreak(ds.Tables("PosPriceBreak")))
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
           Protected Overrides Function GetSchemaSerializable() As XmlSchema
        Dim stream As MemoryStream = New MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.dtPosPriceBreak = CType(MyBase.Tables("PosPriceBreak"), clsDbPosPriceBreak.clsDtPosPriceBreak)
        If (initTable = True) Then
            If (Not (Me.dtPosPriceBreak) Is Nothing) Then
                Me.dtPosPriceBreak.InitVars()
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        ' The set name becomes the root element name when the set is written as XML.
        Me.DataSetName = "PosPriceBreak"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosPriceBreak.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
        Me.dtPosPriceBreak = New clsDbPosPriceBreak.clsDtPosPriceBreak
        MyBase.Tables.Add(Me.dtPosPriceBreak)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializePosPriceBreak() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
        Dim ds As clsDsPosPriceBreak = New clsDsPosPriceBreak()
        Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
        Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
        Dim any As XmlSchemaAny = New XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As XmlSchema = ds.GetSchemaSerializable
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As MemoryStream = New MemoryStream()
            Dim s2 As MemoryStream = New MemoryStream()
            Try
                Dim schema As XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, XmlSchema)
                    ' Clears the reused buffer so leftover bytes from a longer earlier schema are
                    ' not compared.
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Equal lengths are a quick pre-check. The loop then reads both streams in
                    ' step and stops at the first differing byte, so reaching the end of s1 means
                    ' every byte matched. Example: two 100-byte schemas that differ at zero-based
                    ' offset 40 leave s1.Position at 41, short of 100, so there is no return.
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
        ' Reached when no identical schema was found, including when the namespace had no schemas
        ' at all. The schema is added and the wildcard type is returned.
        xs.Add(dsSchema)
        Return type
    End Function

End Class
