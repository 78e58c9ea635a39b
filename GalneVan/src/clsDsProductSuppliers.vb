' Defines a typed DataSet that holds one table of product–supplier links. Each row has a Guid key,
' product code, supplier code, integer order, a code string and an active flag. The nested table
' class creates the columns, builds typed rows and re-raises the base row events as typed events.
' The row class reads and writes its values through its owning table. The dataset class creates
' the table and keeps its cached table and column references in step through InitVars after
' cloning, deserialization, XML reads and table removal; those references must be bound before row
' accessors are used.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml

Partial Public NotInheritable Class clsDbProductSuppliers
    Partial Public Class clsDtProductSuppliers
        Inherits System.Data.TypedTableBase(Of clsDrProductSuppliers)

        ''' <summary>
        ''' Cached column references, set by InitClass when the columns are created and rebound by
        ''' name in InitVars. They must be refreshed whenever the table's column objects are
        ''' replaced, as in Clone. Only the ID column rejects DBNull; the other five accept it.
        ''' </summary>
        Private m_dcProductSuppliersID As DataColumn

        Private m_dcfldProductCode As DataColumn

        Private m_dcfldSupplierCode As DataColumn

        Private m_dcProductSuppliersOrder As DataColumn

        Private m_dcProductSuppliersCode As DataColumn

        Private m_dcProductSuppliersIsActive As DataColumn

        ''' <summary>
        ''' Typed counterparts of the base row events. The OnRow* overrides below raise them after
        ''' the base handlers run, with the row cast to clsDrProductSuppliers.
        ''' </summary>
        Public Event ProductSuppliersRowChanging As ProductSuppliersRowChangeEventHandler

        Public Event ProductSuppliersRowChanged As ProductSuppliersRowChangeEventHandler

        Public Event ProductSuppliersRowDeleting As ProductSuppliersRowChangeEventHandler

        Public Event ProductSuppliersRowDeleted As ProductSuppliersRowChangeEventHandler

        ''' <summary>
        ''' Adds a row from NewProductSuppliersRow. Rows.Add throws if the row already belongs to
        ''' this or another table.
        ''' </summary>
        Public Overloads Sub AddProductSuppliersRow(ByVal row As clsDrProductSuppliers)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Builds the row from values given in column order. The array order must match the order
        ''' in which InitClass adds columns, or values land in the wrong columns or fail type
        ''' conversion. For example, (id, "P1", "S1", 1, "C1", True) puts 1 into the Int32 order
        ''' column and True into the flag.
        ''' </summary>
        Public Overloads Function AddProductSuppliersRow(ByVal ProductSuppliersID As System.Guid, ByVal fldProductCode As String, ByVal fldSupplierCode As String, ByVal ProductSuppliersOrder As Integer, ByVal ProductSuppliersCode As String, ByVal ProductSuppliersIsActive As Boolean) As clsDrProductSuppliers
            Dim rowProductSuppliersRow As clsDrProductSuppliers = CType(Me.NewRow, clsDrProductSuppliers)
            Dim columnValuesArray() As Object = New Object() {ProductSuppliersID, fldProductCode, fldSupplierCode, ProductSuppliersOrder, ProductSuppliersCode, ProductSuppliersIsActive}
            ' Assigning ItemArray converts each value to its column's type and checks AllowDBNull
            ' before the row is attached.
            rowProductSuppliersRow.ItemArray = columnValuesArray
            ' If adding throws, the filled row stays detached and is not returned.
            Me.Rows.Add(rowProductSuppliersRow)
            Return rowProductSuppliersRow
        End Function

        ''' <summary>
        ''' The base clone builds the copy through CreateInstance. InitVars then rebinds the cached
        ''' column fields to the copy's columns by name, so they don't point at this table's columns
        ''' or stay unset.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtProductSuppliers = CType(MyBase.Clone, clsDtProductSuppliers)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets the base class create a new table of the same type, so copies stay typed.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtProductSuppliers()
        End Function

        ''' <summary>
        ''' Looks each column up by name. A missing name makes the collection indexer return
        ''' Nothing, so the field stays Nothing and the failure shows up later in an accessor, not
        ''' here.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcProductSuppliersID = Me.Columns(FieldNameProductSuppliersID)
            Me.m_dcfldProductCode = Me.Columns(FieldNamefldProductCode)
            Me.m_dcfldSupplierCode = Me.Columns(FieldNamefldSupplierCode)
            Me.m_dcProductSuppliersOrder = Me.Columns(FieldNameProductSuppliersOrder)
            Me.m_dcProductSuppliersCode = Me.Columns(FieldNameProductSuppliersCode)
            Me.m_dcProductSuppliersIsActive = Me.Columns(FieldNameProductSuppliersIsActive)
        End Sub

        ''' <summary>
        ''' Creates the six columns in the order AddProductSuppliersRow expects. Running it on a
        ''' table that already holds these columns would throw on the duplicate names.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcProductSuppliersID = New DataColumn(FieldNameProductSuppliersID, GetType(System.Guid), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductSuppliersID.AllowDBNull = False
            Me.Columns.Add(Me.m_dcProductSuppliersID)
            Me.m_dcfldProductCode = New DataColumn(FieldNamefldProductCode, GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldProductCode.AllowDBNull = True
            Me.Columns.Add(Me.m_dcfldProductCode)
            Me.m_dcfldSupplierCode = New DataColumn(FieldNamefldSupplierCode, GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.m_dcfldSupplierCode.AllowDBNull = True
            Me.Columns.Add(Me.m_dcfldSupplierCode)
            Me.m_dcProductSuppliersOrder = New DataColumn(FieldNameProductSuppliersOrder, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductSuppliersOrder.AllowDBNull = True
            Me.Columns.Add(Me.m_dcProductSuppliersOrder)
            Me.m_dcProductSuppliersCode = New DataColumn(FieldNameProductSuppliersCode, GetType(System.String), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductSuppliersCode.AllowDBNull = True
            Me.Columns.Add(Me.m_dcProductSuppliersCode)
            Me.m_dcProductSuppliersIsActive = New DataColumn(FieldNameProductSuppliersIsActive, GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            Me.m_dcProductSuppliersIsActive.AllowDBNull = True
            Me.Columns.Add(Me.m_dcProductSuppliersIsActive)
        End Sub

        ''' <summary>
        ''' Returns a detached row with this table's schema. NewRow does not add it, so fill it and
        ''' pass it to AddProductSuppliersRow.
        ''' </summary>
        Public Function NewProductSuppliersRow() As clsDrProductSuppliers
            Return CType(Me.NewRow, clsDrProductSuppliers)
        End Function

        ''' <summary>
        ''' NewRow reaches this override through the base class. Because of it, every row here is a
        ''' clsDrProductSuppliers, and the casts in NewProductSuppliersRow and the event overrides
        ''' succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrProductSuppliers(builder)
        End Function

        ''' <summary>
        ''' Names the row type to the base class; it must agree with NewRowFromBuilder.
        ''' </summary>
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrProductSuppliers)
        End Function

        ''' <summary>
        ''' The base handler runs first, so untyped RowChanged subscribers hear of the change before
        ''' typed ones. The hidden event field is Nothing when nobody has subscribed, which skips
        ''' building the event args.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.ProductSuppliersRowChangedEvent) Is Nothing) Then
                RaiseEvent ProductSuppliersRowChanged(Me, New clsDtProductSuppliersRowChangeEventArgs(CType(e.Row, clsDrProductSuppliers), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Same pattern as OnRowChanged; an exception from a typed handler here stops the pending
        ''' change.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.ProductSuppliersRowChangingEvent) Is Nothing) Then
                RaiseEvent ProductSuppliersRowChanging(Me, New clsDtProductSuppliersRowChangeEventArgs(CType(e.Row, clsDrProductSuppliers), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' After deletion the row's current values can no longer be read, so typed handlers should
        ''' read the original version.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.ProductSuppliersRowDeletedEvent) Is Nothing) Then
                RaiseEvent ProductSuppliersRowDeleted(Me, New clsDtProductSuppliersRowChangeEventArgs(CType(e.Row, clsDrProductSuppliers), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Raised before the row is marked deleted, so handlers can still read its current values.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.ProductSuppliersRowDeletingEvent) Is Nothing) Then
                RaiseEvent ProductSuppliersRowDeleting(Me, New clsDtProductSuppliersRowChangeEventArgs(CType(e.Row, clsDrProductSuppliers), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove detaches the row at once instead of marking it Deleted, so no deletion is
        ''' kept for a later update; the row's Delete keeps that change.
        ''' </summary>
        Public Sub RemoveProductSuppliersRow(ByVal row As clsDrProductSuppliers)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Signature shared by the four typed row events of this table.
        ''' </summary>
        Public Delegate Sub ProductSuppliersRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtProductSuppliersRowChangeEventArgs)

    End Class

    ''' <summary>
    ''' Typed row whose properties read and write through the owning table's column accessors.
    ''' </summary>
    Public Class clsDrProductSuppliers
        Inherits DataRow

        ''' <summary>
        ''' Set once in the constructor from Me.Table; the builder comes from the table's
        ''' NewRowFromBuilder, so the cast holds.
        ''' </summary>
        Private m_dtProductSuppliers As clsDtProductSuppliers

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
            Me.m_dtProductSuppliers = CType(Me.Table, clsDtProductSuppliers)
        End Sub

        ''' <summary>
        ''' Has no Is…Null or Set…Null helpers because its column disallows DBNull.
        ''' </summary>
        Public Property ProductSuppliersID As System.Guid
            Get
                Dim value As Object = Me(Me.m_dtProductSuppliers.ProductSuppliersIDColumn)
                If (value Is Nothing) Then
                    Return Nothing
                Else
                    Return CType(value, System.Guid)
                End If
            End Get
            Set
                Me(Me.m_dtProductSuppliers.ProductSuppliersIDColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Reading while the value is DBNull makes the cast throw InvalidCastException, which is
        ''' rethrown as StrongTypingException; check IsfldProductCodeNull first.
        ''' </summary>
        Public Property fldProductCode As String
            Get
                Try
                    Return CType(Me(Me.m_dtProductSuppliers.fldProductCodeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldProductCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductSuppliers.fldProductCodeColumn) = value
            End Set
        End Property

        ''' <summary>
        ''' Test this before reading fldProductCode to avoid the exception.
        ''' </summary>
        Public Function IsfldProductCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtProductSuppliers.fldProductCodeColumn)
        End Function

        ''' <summary>
        ''' Stores DBNull, which the column allows; the getter then throws until a value is set
        ''' again.
        ''' </summary>
        Public Sub SetfldProductCodeNull()
            Me(Me.m_dtProductSuppliers.fldProductCodeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same DBNull rule as fldProductCode: check IsfldSupplierCodeNull before reading.
        ''' </summary>
        Public Property fldSupplierCode As String
            Get
                Try
                    Return CType(Me(Me.m_dtProductSuppliers.fldSupplierCodeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldSupplierCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductSuppliers.fldSupplierCodeColumn) = value
            End Set
        End Property

        Public Function IsfldSupplierCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtProductSuppliers.fldSupplierCodeColumn)
        End Function

        ''' <summary>
        ''' After this, IsfldSupplierCodeNull returns True and the getter throws.
        ''' </summary>
        Public Sub SetfldSupplierCodeNull()
            Me(Me.m_dtProductSuppliers.fldSupplierCodeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A DBNull order is not read as 0: the cast throws, so check IsProductSuppliersOrderNull
        ''' when the order may be missing.
        ''' </summary>
        Public Property ProductSuppliersOrder As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtProductSuppliers.ProductSuppliersOrderColumn), Integer)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductSuppliersOrder' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductSuppliers.ProductSuppliersOrderColumn) = value
            End Set
        End Property

        Public Function IsProductSuppliersOrderNull() As Boolean
            Return Me.IsNull(Me.m_dtProductSuppliers.ProductSuppliersOrderColumn)
        End Function

        Public Sub SetProductSuppliersOrderNull()
            Me(Me.m_dtProductSuppliers.ProductSuppliersOrderColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' Same DBNull rule as the other string columns; IsProductSuppliersCodeNull guards the
        ''' read.
        ''' </summary>
        Public Property ProductSuppliersCode As String
            Get
                Try
                    Return CType(Me(Me.m_dtProductSuppliers.ProductSuppliersCodeColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductSuppliersCode' in table 'dtDataTable' is DBNul" & "l.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductSuppliers.ProductSuppliersCodeColumn) = value
            End Set
        End Property

        Public Function IsProductSuppliersCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtProductSuppliers.ProductSuppliersCodeColumn)
        End Function

        Public Sub SetProductSuppliersCodeNull()
            Me(Me.m_dtProductSuppliers.ProductSuppliersCodeColumn) = System.Convert.DBNull
        End Sub

        ''' <summary>
        ''' A DBNull flag is neither True nor False here, since the getter throws. Callers that
        ''' treat a missing flag as inactive must test IsProductSuppliersIsActiveNull first.
        ''' </summary>
        Public Property ProductSuppliersIsActive As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtProductSuppliers.ProductSuppliersIsActiveColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'ProductSuppliersIsActive' in table 'dtDataTable' is DB" & "Null.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductSuppliers.ProductSuppliersIsActiveColumn) = value
            End Set
        End Property

        Public Function IsProductSuppliersIsActiveNull() As Boolean
            Return Me.IsNull(Me.m_dtProductSuppliers.ProductSuppliersIsActiveColumn)
        End Function

        Public Sub SetProductSuppliersIsActiveNull()
            Me(Me.m_dtProductSuppliers.ProductSuppliersIsActiveColumn) = System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Pairs the affected typed row with the DataRowAction; built by the table's OnRow* overrides
    ''' and read-only afterwards.
    ''' </summary>
    Public Class clsDtProductSuppliersRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrProductSuppliers

        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrProductSuppliers, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row As clsDrProductSuppliers
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action As DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class

''' <summary>
''' DataSet for the single ProductSuppliers table. It keeps dtProductSuppliers pointing at the table
''' instance currently held in Tables.
''' </summary>
Public Class clsDsProductSuppliers
    Inherits DataSet

    ''' <summary>
    ''' Refreshed by InitVars. It becomes Nothing if the table is removed or missing after
    ''' deserialization.
    ''' </summary>
    Private dtProductSuppliers As clsDbProductSuppliers.clsDtProductSuppliers

    ''' <summary>
    ''' Backing value for the overridden SchemaSerializationMode; defaults to including the schema.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema

    ''' <summary>
    ''' BeginInit and EndInit bracket building the table. The schema handlers are attached after
    ''' InitClass, so only later changes to Tables or Relations reach SchemaChanged.
    ''' </summary>
    <DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    ''' <summary>
    ''' Passing False to the base constructor stops it building the schema, so this constructor does
    ''' it. Binary-serialized data already restores the tables, so only the cached reference is
    ''' rebound; InitVars(False) skips the table's own column rebinding.
    ''' </summary>
    <DebuggerStepThrough()> _
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context, False)
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' In the other formats the schema arrives as an XML string under the "XmlSchema" entry.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        ' With IncludeSchema, the schema is read into a scratch DataSet, and the ProductSuppliers
        ' table is rewrapped as the typed table so its rows use the typed row class. The dataset
        ' properties are then copied, and Merge with MissingSchemaAction.Add brings in any other
        ' tables from the schema.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("ProductSuppliers")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbProductSuppliers.clsDtProductSuppliers(ds.Tables("ProductSuppliers")))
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
            ' Without an included schema, the XML schema is applied directly to this instance.
            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Row data is loaded only after the schema is in place, so it has matching tables to fill.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    ''' <summary>
    ''' Nothing when the deserialized schema had no ProductSuppliers table.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property ProductSuppliers As clsDbProductSuppliers.clsDtProductSuppliers
        Get
            Return Me.dtProductSuppliers
        End Get
    End Property

    ''' <summary>
    ''' Kept in a field so that Clone can copy it to the new instance.
    ''' </summary>
    <System.ComponentModel.BrowsableAttribute(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Shadowed only to hide it from designer serialization; it behaves as the base collection.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables As DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations As DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    ''' <summary>
    ''' Used by the base class to build a derived dataset instead of the public constructor; it
    ''' builds the table but attaches no schema-change handlers.
    ''' </summary>
    <DebuggerStepThrough()> _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    ''' <summary>
    ''' The base clone copies the schema. InitVars then points dtProductSuppliers and its column
    ''' fields at the copy's objects, and the serialization mode, held in a field here, is copied
    ''' explicitly.
    ''' </summary>
    <DebuggerStepThrough()> _
    Public Overrides Function Clone() As DataSet
        Dim cln As clsDsProductSuppliers = CType(MyBase.Clone(), clsDsProductSuppliers)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    ''' <summary>
    ''' Returning False keeps Tables out of designer serialization; InitClass rebuilds the typed
    ''' schema instead.
    ''' </summary>
    <DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returning False keeps Relations out of designer serialization as well.
    ''' </summary>
    <DebuggerStepThrough()> _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Reset clears the current tables before reading, so the typed table is recreated from the
    ''' read data and InitVars rebinds it. In the other branch, data is read into the existing
    ''' schema and references are refreshed afterwards.
    ''' </summary>
    <DebuggerStepThrough()> _
    Protected Overrides Sub ReadXmlSerializable(reader As XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("ProductSuppliers")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbProductSuppliers.clsDtProductSuppliers(ds.Tables("ProductSuppliers")))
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

    ''' <summary>
    ''' Writes this dataset's schema to memory and parses it back. Position is reset to 0 first, or
    ''' the reader would start at the end of the stream and find nothing.
    ''' </summary>
    <DebuggerStepThrough()> _
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    ''' <summary>
    ''' Rebinds both the dataset's table reference and the table's column fields.
    ''' </summary>
    <DebuggerStepThrough()> _
    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub

    ''' <summary>
    ''' Finds the table by name; if it is missing, the reference becomes Nothing and the column
    ''' rebinding is skipped.
    ''' </summary>
    <DebuggerStepThrough()> _
    Friend Overloads Sub InitVars(initTable As Boolean)
        Me.dtProductSuppliers = CType(MyBase.Tables("ProductSuppliers"), clsDbProductSuppliers.clsDtProductSuppliers)
        If (initTable = True) Then
            If (Not (Me.dtProductSuppliers) Is Nothing) Then
                Me.dtProductSuppliers.InitVars()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the dataset's name, prefix and namespace, turns on constraint checking and creates the
    ''' one typed table.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub InitClass()
        Me.DataSetName = "ProductSuppliers"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/ProductSuppliers.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        Me.dtProductSuppliers = New clsDbProductSuppliers.clsDtProductSuppliers()
        MyBase.Tables.Add(Me.dtProductSuppliers)
    End Sub

    ''' <summary>
    ''' Keeps the designer from serializing the ProductSuppliers property.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Function ShouldSerializeProductSuppliers() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Only removals matter. After one, the cached reference is refreshed and becomes Nothing if
    ''' ProductSuppliers itself was removed.
    ''' </summary>
    <DebuggerStepThrough()> _
    Private Sub SchemaChanged(sender As Object, e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    ''' <summary>
    ''' Builds a complex type that accepts any element in this dataset's namespace. It adds the
    ''' dataset schema to xs unless a byte-identical schema with the same target namespace is
    ''' already there.
    ''' </summary>
    <DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsProductSuppliers = New clsDsProductSuppliers()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' Schemas count as the same only if their written bytes match; different lengths skip the
        ' byte loop at once.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Try
                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0
                        ' Reads pairwise until a byte differs or s1 ends. Reaching the end means
                        ' every byte matched, for example two 1200-byte writes that agree at each
                        ' position.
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
        ' Reached when no identical schema is found, even if xs already holds other schemas for
        ' the same namespace.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' Same signature as the table's nested delegate; the table's events use the nested one.
    ''' </summary>
    Public Delegate Sub ProductSuppliersRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbProductSuppliers.clsDtProductSuppliersRowChangeEventArgs)

End Class
