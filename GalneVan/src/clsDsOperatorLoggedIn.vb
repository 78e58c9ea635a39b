' A typed DataSet that holds one table named "OperatorLoggedIn", of type
' clsDbOperatorLoggedIn.clsDtOperatorLoggedIn, and keeps the dtOperatorLoggedIn field bound to
' whatever table of that name is currently in Tables. The public constructor builds the schema
' through InitClass. Deserialization and XML reading rebuild the table from a schema and then call
' InitVars to bind the field again. SchemaChanged reruns InitVars whenever a table or relation is
' removed. The ShouldSerialize overrides, GetSchemaSerializable and GetTypedDataSetSchema control
' how the set is described to designers and XML schema consumers.
Imports System.Runtime.Serialization
Imports System.Xml

Public Class clsDsOperatorLoggedIn
    Inherits DataSet

    ''' <summary>
    ''' Cached reference to the typed table. It is Nothing when Tables holds no "OperatorLoggedIn"
    ''' table, and InitVars must refresh it after anything replaces or removes the table.
    ''' </summary>
    Private dtOperatorLoggedIn As clsDbOperatorLoggedIn.clsDtOperatorLoggedIn

    ''' <summary>
    ''' Backing store for the overridden SchemaSerializationMode. The default IncludeSchema makes
    ''' serialized data carry its schema with it.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    Public Delegate Sub OperatorLoggedInRowChangeEventHandler(
       ByVal sender As Object,
       ByVal e As clsDbOperatorLoggedIn.clsDtOperatorLoggedInRowChangeEventArgs)

#Region "Constructor"
    <System.Diagnostics.DebuggerStepThrough()>
    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()
        ' The handler keeps dtOperatorLoggedIn in step if a table or relation is later removed.
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler =
            AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Sub New(
       ByVal info As SerializationInfo,
       ByVal context As StreamingContext)
        ' Passing False stops the base constructor from building the schema, because this
        ' constructor builds it below.
        MyBase.New(info, context, False)
        ' For binary payloads the base constructor has already restored the tables. Only the field
        ' lookup is redone, and passing False skips the table's own InitVars.
        If Me.IsBinarySerialized(info, context) = True Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler =
                AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' On the XML path the schema arrives as a string stored under "XmlSchema".
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        If (Me.DetermineSchemaSerializationMode(info, context) =
                System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' The schema is first read into a plain DataSet. Its OperatorLoggedIn table is then
            ' wrapped in the typed table class and the set-level properties are copied over. Merge
            ' with MissingSchemaAction.Add brings in any other tables the schema defines.
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New System.Xml.XmlTextReader(New IO.StringReader(strSchema)))
            If Not (ds.Tables("OperatorLoggedIn") Is Nothing) Then
                MyBase.Tables.Add(New clsDbOperatorLoggedIn.clsDtOperatorLoggedIn(ds.Tables("OperatorLoggedIn")))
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
            ' When the schema is excluded, it is read straight into this instance instead of going
            ' through a temporary set.
            Me.ReadXmlSchema(New System.Xml.XmlTextReader(New IO.StringReader(strSchema)))
        End If
        ' Rows are loaded only after the schema exists, since they need its columns.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler =
            AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
#End Region

#Region "TableAccessors"
    <System.ComponentModel.Browsable(False),
        System.ComponentModel.DesignerSerializationVisibility(
        System.ComponentModel.DesignerSerializationVisibility.Content)>
    Public ReadOnly Property OperatorLoggedIn() As clsDbOperatorLoggedIn.clsDtOperatorLoggedIn
        Get
            ' Returns Nothing if the table has been removed from Tables.
            Return Me.dtOperatorLoggedIn
        End Get
    End Property
#End Region

#Region "Properties"
    <System.ComponentModel.BrowsableAttribute(True),
        System.ComponentModel.DesignerSerializationVisibilityAttribute(
        System.ComponentModel.DesignerSerializationVisibility.Visible)>
    Public Overrides Property SchemaSerializationMode() As System.Data.SchemaSerializationMode
        Get
            ' Only stores the mode; Clone copies it to the new instance explicitly.
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(
        System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Tables() As System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(
        System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Relations() As System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

#End Region

#Region "Other methods"
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub InitializeDerivedDataSet()
        ' The base DataSet calls this when it needs a fresh instance of this type; it builds the
        ' default schema the same way the public constructor does.
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function Clone() As System.Data.DataSet
        ' InitVars binds the clone's field to the clone's own table. The serialization mode lives
        ' in a private field, so it is copied by hand.
        Dim cln As clsDsOperatorLoggedIn = CType(MyBase.Clone, clsDsOperatorLoggedIn)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode

        Return cln
    End Function

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Function ShouldSerializeTables() As Boolean

        ' Returning False keeps designers from writing the table collection out, since InitClass
        ' recreates it.
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Function ShouldSerializeRelations() As Boolean

        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub ReadXmlSerializable(
       ByVal reader As XmlReader)

        If (Me.DetermineSchemaSerializationMode(reader) =
                System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset clears the table the constructor created; adding a second table named
            ' "OperatorLoggedIn" would otherwise fail.
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If Not (ds.Tables("OperatorLoggedIn") Is Nothing) Then
                MyBase.Tables.Add(New clsDbOperatorLoggedIn.clsDtOperatorLoggedIn(ds.Tables("OperatorLoggedIn")))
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
            ' Without an embedded schema, the XML is read into the existing typed table and the
            ' field is rebound afterwards.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        ' The schema is written to memory and parsed back as an XmlSchema object. Position is
        ' reset to 0 so the reader starts at the first byte.
        Dim stream As IO.MemoryStream = New IO.MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        stream.Position = 0

        Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    <System.Diagnostics.DebuggerStepThrough()>
    Friend Sub InitVars()
        ' The parameterless form also calls the table's own InitVars.
        InitVars(True)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Friend Sub InitVars(ByVal initTable As Boolean)
        ' The CType yields Nothing when the table is absent, so the check below guards the table's
        ' InitVars call.
        Me.dtOperatorLoggedIn = CType((MyBase.Tables("OperatorLoggedIn")), clsDbOperatorLoggedIn.clsDtOperatorLoggedIn)
        If (initTable = True) Then
            If (Not (Me.dtOperatorLoggedIn) Is Nothing) Then
                Me.dtOperatorLoggedIn.InitVars()
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitClass()
        Me.DataSetName = "OperatorLoggedIn"
        Me.Prefix = ""
        ' GetTypedDataSetSchema also uses this namespace for its xs:any wildcard.
        Me.Namespace = "http://tempuri.org/OperatorLoggedIn.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtOperatorLoggedIn = New clsDbOperatorLoggedIn.clsDtOperatorLoggedIn()
        MyBase.Tables.Add(Me.dtOperatorLoggedIn)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Function ShouldSerializeOperatorLoggedIn() As Boolean

        ' False keeps designers from serializing the OperatorLoggedIn property.
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub SchemaChanged(
       sender As Object,
       e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals matter here: afterwards the field may still point at a table no longer in
        ' Tables. The lookup is redone, and the field becomes Nothing if the table is gone.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function GetTypedDataSetSchema(
       xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        ' A throwaway instance supplies the namespace and the schema.
        Dim ds As clsDsOperatorLoggedIn = New clsDsOperatorLoggedIn()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()

        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        ' The returned type is a sequence holding one wildcard element in the DataSet namespace,
        ' so consumers see an open element rather than the table's full structure.
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()

        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence

        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' Each schema already in xs under the same target namespace is serialized and compared
        ' with this one. On a match, the type is returned without adding anything to xs.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As IO.MemoryStream = New IO.MemoryStream()
            Dim s2 As IO.MemoryStream = New IO.MemoryStream()

            Try
                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                While schemas.MoveNext

                    schema = CType(schemas.Current,
                        System.Xml.Schema.XmlSchema)

                    ' Emptying s2 lets each candidate schema be written from the start.
                    s2.SetLength(0)
                    schema.Write(s2)

                    ' Unequal lengths skip the byte walk. The inner loop advances both streams
                    ' until a byte pair differs or s1 runs out, and reaching the end of s1 counts
                    ' as a match.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        While ((s1.Position <> s1.Length) _
                                AndAlso (s1.ReadByte = s2.ReadByte))

                        End While

                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If

                End While
            Finally

                ' The Finally block closes both streams, including when the match returns early.
                If (Not (s1) Is Nothing) Then
                    s1.Close()
                End If

                If (Not (s2) Is Nothing) Then
                    s2.Close()
                End If
            End Try
        End If
        ' Reached when the namespace is absent from xs or no candidate matched, so the schema is
        ' registered before the type is returned.
        xs.Add(dsSchema)

        Return type
    End Function
#End Region

End Class
