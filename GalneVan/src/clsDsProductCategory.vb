' A typed DataSet that owns one product category table and keeps the dtProductCategory field
' pointing at the table named "ProductCategory" in its Tables collection. The public constructor
' builds the schema in InitClass between BeginInit and EndInit. Deserialization, Clone and XML
' reading rebuild the tables and then call InitVars to re-bind the field, and SchemaChanged
' re-binds it whenever a table or relation is removed. Serialization includes the schema by
' default and keeps the Tables and Relations collections out of designer serialization.
' GetTypedDataSetSchema exposes the DataSet's schema to an XmlSchemaSet and adds it only when no
' byte-identical schema with the same namespace is already there.
Imports System.Xml
Imports System.IO
Imports System.ComponentModel

Public Class clsDsProductCategory
    Inherits DataSet

    ''' <summary>
    ''' May be Nothing after the ProductCategory table is removed, or after loading input that
    ''' contains no such table. The ProductCategory property then returns Nothing.
    ''' </summary>
    Private dtProductCategory As clsDbProductCategory.clsDtProductCategory

    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    ''' <summary>
	''' Initializes a new instance of the <see cref="clsDsProductCategory"/> class.
	''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
Public Sub New()
        MyBase.New()

        BeginInit()
        InitClass()

        ' The handlers are attached only after InitClass has added the table, and SchemaChanged
        ' reacts only to removals anyway.
        AddHandler MyBase.Tables.CollectionChanged, New CollectionChangeEventHandler(AddressOf SchemaChanged)
        AddHandler Me.Relations.CollectionChanged, New CollectionChangeEventHandler(AddressOf SchemaChanged)

        EndInit()
    End Sub

    ''' <summary>
	''' Initializes a new instance of the <see cref="clsDsProductCategory"/> class.
	''' </summary>
	''' <param name="info">The info.</param>
	''' <param name="context">The context.</param>
    <System.Diagnostics.DebuggerStepThrough()>
Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Passing False tells the base constructor not to build the schema itself; the branches
        ' below decide how it is restored.
        MyBase.New(info, context, False)

        ' In binary form the base has already restored the tables, so only the field is re-bound
        ' (initTable False) before the handlers are attached.
        If (Me.IsBinarySerialized(info, context) = True) Then

            Me.InitVars(False)

            AddHandler MyBase.Tables.CollectionChanged, New CollectionChangeEventHandler(AddressOf SchemaChanged)
            AddHandler Me.Relations.CollectionChanged, New CollectionChangeEventHandler(AddressOf SchemaChanged)

            Return
        End If

        Dim strSchema As String = CStr(info.GetValue("XmlSchema", GetType(System.String)))
        If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then

            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))

            ' Only the table named ProductCategory is wrapped in the typed table class. Any other
            ' table in the schema arrives as a plain DataTable through the Merge below.
            If (Not (ds.Tables("ProductCategory")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbProductCategory.clsDtProductCategory(ds.Tables("ProductCategory")))
            End If

            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' MissingSchemaAction.Add lets the Merge bring in tables and columns that are not yet
            ' in this DataSet; preserveChanges False lets incoming values replace existing ones.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()

        Else

            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))

        End If

        ' Row data is loaded only now, because it needs the schema built above to be in place.
        Me.GetSerializationData(info, context)

        AddHandler MyBase.Tables.CollectionChanged, New CollectionChangeEventHandler(AddressOf SchemaChanged)
        AddHandler Me.Relations.CollectionChanged, New CollectionChangeEventHandler(AddressOf SchemaChanged)
    End Sub

    ''' <summary>
	''' Gets the table.
	''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ProductCategory() As clsDbProductCategory.clsDtProductCategory

        Get

            Return Me.dtProductCategory
        End Get
    End Property

    ''' <summary>
	''' Gets or sets the schema serialization mode.
	''' </summary>
	''' <value>The schema serialization mode.</value>
    <System.ComponentModel.BrowsableAttribute(True), _
    System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode

        Get

            Return _schemaSerializationMode
        End Get

        Set(ByVal value As SchemaSerializationMode)

            ' Only the private field is stored, which is why Clone copies this value explicitly.
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
	''' Gets the tables.
	''' </summary>
	''' <value>The tables.</value>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As DataTableCollection

        Get

            ' Shadowed only to attach the Hidden designer attribute. It returns the same
            ' collection as the base.
            Return MyBase.Tables
        End Get
    End Property

    ''' <summary>
	''' Gets the relations.
	''' </summary>
	''' <value>The relations.</value>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As DataRelationCollection

        Get

            Return MyBase.Relations
        End Get
    End Property

    '<summary>Initializes the derived data set.</summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub InitializeDerivedDataSet()
        ' Builds the same schema as the public constructor but attaches no SchemaChanged handlers.
        BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    '<summary>Clones this instance.</summary>
    '<returns>The cloned instance.</returns>
    <System.Diagnostics.DebuggerStepThrough()>
Public Overrides Function Clone() As System.Data.DataSet

        ' The base Clone returns a new instance of this type with the schema copied. Its typed
        ' field must be bound again by InitVars before the clone is returned.
        Dim cln As clsDsProductCategory = CType(MyBase.Clone(), clsDsProductCategory)

        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode

        Return cln
    End Function

    '<summary>Should the serialize tables.</summary>
    '<returns>True if serialize tables.</returns>
    <System.Diagnostics.DebuggerStepThrough()>
Protected Overrides Function ShouldSerializeTables() As Boolean

        ' Returning False keeps Tables from being serialized as a separate member; the tables
        ' travel with the schema instead.
        Return False
    End Function

    '<summary>Should the serialize relations.</summary>
    '<returns>True if serialize relations.</returns>
    <System.Diagnostics.DebuggerStepThrough()>
Protected Overrides Function ShouldSerializeRelations() As Boolean

        Return False
    End Function

    'Reads the XML serializable.
    <System.Diagnostics.DebuggerStepThrough()>
Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then

            ' Reset clears the existing tables first, so adding a fresh ProductCategory table
            ' below cannot clash with one of the same name.
            Me.Reset()

            Dim ds As DataSet = New DataSet
            ds.ReadXml(reader)

            If (Not (ds.Tables("ProductCategory")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbProductCategory.clsDtProductCategory(ds.Tables("ProductCategory")))
            End If

            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)

            InitVars()

        Else

            ' With the schema excluded, the XML is read into the schema this DataSet already has,
            ' and the field is then re-bound.
            Me.ReadXml(reader)
            InitVars()

        End If
    End Sub

    'Gets the schema serializable.
    <System.Diagnostics.DebuggerStepThrough()>
Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema

        Dim stream As New System.IO.MemoryStream
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        ' The stream must be rewound after writing; otherwise the reader would start at the end
        ' and parse nothing.
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    '<summary>Initializes the vars.</summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Friend Sub InitVars()
        Me.InitVars(True)
    End Sub

    '<summary>Initializes the vars.</summary>
    '<param name="initTable">if set to true [init table].</param>
    <System.Diagnostics.DebuggerStepThrough()>
Friend Sub InitVars(ByVal initTable As Boolean)

        ' Tables returns Nothing when no table has that name, which leaves the field Nothing. A
        ' table with that name that is not a clsDtProductCategory makes this cast throw
        ' InvalidCastException.
        Me.dtProductCategory = CType(MyBase.Tables("ProductCategory"), clsDbProductCategory.clsDtProductCategory)

        If (initTable = True) Then

            If (Not (Me.dtProductCategory) Is Nothing) Then
                ' Runs only when initTable is True and the table exists. The
                ' binary-deserialization path passes False and skips this step.
                Me.dtProductCategory.InitVars()
            End If
        End If
    End Sub

    '<summary>Inits the class.</summary>
    <System.Diagnostics.DebuggerStepThrough()>
Private Sub InitClass()

        Me.DataSetName = "ProductCategory"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/ProductCategory.xsd"
        Me.EnforceConstraints = True
        ' Matches the field's initial value, so a new instance serializes its schema along with
        ' its data.
        Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema

        Me.dtProductCategory = New clsDbProductCategory.clsDtProductCategory()
        ' The table is added before the SchemaChanged handlers are attached in the constructor.
        MyBase.Tables.Add(Me.dtProductCategory)

    End Sub

    ''' <summary>
	''' Should the serialize.
	''' </summary>
	''' <returns>True if serialize product category.</returns>
    <System.Diagnostics.DebuggerStepThrough()>
Private Function ShouldSerializeProductCategory() As Boolean

        ' Returning False keeps the designer from serializing the ProductCategory property on its
        ' own.
        Return False
    End Function

    ''' <summary>
	''' Schemas the changed.
	''' </summary>
	''' <param name="sender">The sender.</param>
	''' <param name="e">The <see cref="System.ComponentModel.CollectionChangeEventArgs"/> instance containing the event data.</param>
    <System.Diagnostics.DebuggerStepThrough()>
Private Sub SchemaChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)

        ' Additions are ignored because they cannot invalidate the field, but any removal from
        ' Tables or Relations re-runs InitVars, which sets the field to Nothing if the
        ' ProductCategory table is gone.
        If (e.Action = CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
	''' Gets the typed data set schema.
	''' </summary>
	''' <param name="xs">The xs.</param>
	''' <returns>XmlSchemaComplexType.</returns>
    <System.Diagnostics.DebuggerStepThrough()>
Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType

        ' A throwaway instance supplies the namespace and the serialized schema.
        Dim ds As clsDsProductCategory = New clsDsProductCategory()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()

        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        ' The returned type is a sequence holding one xs:any from this DataSet's namespace, and
        ' the full schema is added to xs.
        type.Particle = sequence

        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' When xs already holds schemas for this namespace, each one is compared byte for byte
        ' with this DataSet's schema.
        If (xs.Contains(dsSchema.TargetNamespace) = True) Then

            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()

            Try

                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator()

                While schemas.MoveNext()

                    schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)

                    ' Lengths are compared first so that only streams of equal size are scanned.
                    If (s1.Length = s2.Length) Then

                        s1.Position = 0
                        s2.Position = 0

                        ' Advances while the bytes agree. For two 500-byte streams that first
                        ' differ at index 36, ReadByte leaves s1 at position 37, so the test below
                        ' fails and the next schema is tried.
                        While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte() = s2.ReadByte()))


                        End While

                        If (s1.Position = s1.Length) Then
                            ' A match returns without adding, so xs does not end up with a
                            ' duplicate copy of the schema.
                            Return type

                        End If
                    End If

                End While

            Finally

                ' The Finally block also runs on the early Return above, so both streams are
                ' closed on every path.
                If (Not (s1) Is Nothing) Then
                    s1.Close()

                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close()

                End If
            End Try
        End If

        ' Reached when no schema in xs has this namespace or none of them matched, so the schema
        ' is added exactly once here.
        xs.Add(dsSchema)
        Return type

    End Function

#Region " Delegates "

    Public Delegate Sub ProductCategoryRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbProductCategory.clsDtProductCategoryRowChangeEventArgs)

#End Region

End Class
