' Defines a strongly typed ADO.NET dataset for till counts: a table type with six non-null columns
' (Int32 ID, Int64 shift ID, Int32 denomination ID, Int32 count and two Decimal amounts), a row
' type with typed properties over those columns, an event-args type for row notifications, and a
' dataset that holds one such table named "PosTillCounts". The dataset creates the table when
' constructed and rebinds its cached table field through InitVars whenever the table is rebuilt by
' cloning, deserialization, XML reading or removal. The table in turn re-caches its column fields
' through its own InitVars. Rows reach their columns through the table they capture at
' construction, so those column fields must be bound before typed property access.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Schema

Partial Public NotInheritable Class clsDbPosTillCounts
    Inherits System.Object

    Partial Public Class clsDtPosTillCounts
        Inherits System.Data.TypedTableBase(Of clsDrPosTillCounts)
		
		''' <summary>
		''' Cached column objects let row accessors index by DataColumn instead of by name; they
		''' belong to one table instance, so every clone must rebind them through InitVars.
		''' </summary>
		Private m_dcTillCountID As DataColumn
		Private m_dcfldSalesShiftID As DataColumn
		Private m_dcDenominationID As DataColumn
		Private m_dcCount As DataColumn
		Private m_dcValue As DataColumn
		Private m_dcTotalValue As DataColumn

        ''' <summary>
        ''' Raised from OnRowDeleting and OnRowDeleted below, wrapping the untyped row in the typed
        ''' event-args class.
        ''' </summary>
        Public Event PosTillCountsRowDeleting As PosTillCountsRowChangeEventHandler

        Public Event PosTillCountsRowDeleted As PosTillCountsRowChangeEventHandler

        ''' <summary>
        ''' Adds a row obtained from NewPosTillCountsRow; all six columns must hold values first,
        ''' because each column rejects DBNull when the row joins the table.
        ''' </summary>
        Public Overloads Sub AddPosTillCountsRow(ByVal row As clsDrPosTillCounts)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Values go into ItemArray by position, so the array order must match the order InitClass
        ''' adds the columns. For example, AddPosTillCountsRow(1, 42, 3, 5, 2.50D, 12.50D) stores 5
        ''' in Count, 2.50 in Value and 12.50 in TotalValue; the table does not derive TotalValue
        ''' from Count and Value, the caller supplies it.
        ''' </summary>
        Public Overloads Function AddPosTillCountsRow(ByVal TillCountID As Integer, ByVal fldSalesShiftID As Long, ByVal DenominationID As Integer, ByVal Count As Integer, ByVal Value As Decimal, ByVal TotalValue As Decimal) As clsDrPosTillCounts
            Dim rowPosTillCountsRow As clsDrPosTillCounts = CType(Me.NewRow, clsDrPosTillCounts)
            Dim columnValuesArray() As Object = New Object() {TillCountID, fldSalesShiftID, DenominationID, Count, Value, TotalValue}
			rowPosTillCountsRow.ItemArray = columnValuesArray
			Me.Rows.Add(rowPosTillCountsRow)
			Return rowPosTillCountsRow
        End Function
		
		''' <summary>
		''' MyBase.Clone copies the schema into a new instance from CreateInstance; InitVars then
		''' points the clone's fields at the clone's own columns instead of leaving them as the new
		''' instance's constructor set them.
		''' </summary>
		Public Overrides Function Clone() As System.Data.DataTable
			Dim cln As clsDtPosTillCounts = CType(MyBase.Clone, clsDtPosTillCounts)
			cln.InitVars
			Return cln
		End Function

        ''' <summary>
        ''' DataTable.Clone and copy operations call this, so copies come back as this typed class
        ''' and not a plain DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As System.Data.DataTable
            Return New clsDtPosTillCounts()
        End Function
		
		''' <summary>
		''' Looks columns up by name in the existing collection; a name not present yields Nothing,
		''' which later makes the matching row property fail.
		''' </summary>
		Friend Sub InitVars()
			m_dcTillCountID = Me.Columns(FieldNameTillCountID)
            m_dcfldSalesShiftID = Me.Columns(FieldNamefldSalesShiftID)
			m_dcDenominationID = Me.Columns(FieldNameDenominationID)
			m_dcCount = Me.Columns(FieldNameCount)
			m_dcValue = Me.Columns(FieldNameValue)
			m_dcTotalValue = Me.Columns(FieldNameTotalValue)
		End Sub
		
		''' <summary>
		''' Builds the schema; the Add order fixes each column's ordinal, which
		''' AddPosTillCountsRow's ItemArray relies on. AllowDBNull = False on every column means a
		''' row with any column left unset is refused when added.
		''' </summary>
		Private Sub InitClass()
            m_dcTillCountID = New DataColumn(FieldNameTillCountID, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
			m_dcTillCountID.AllowDBNull = false
            Me.Columns.Add(m_dcTillCountID)
            m_dcfldSalesShiftID = New DataColumn(FieldNamefldSalesShiftID, GetType(System.Int64), Nothing, System.Data.MappingType.Element)
			m_dcfldSalesShiftID.AllowDBNull = false
            Me.Columns.Add(m_dcfldSalesShiftID)
            m_dcDenominationID = New DataColumn(FieldNameDenominationID, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
			m_dcDenominationID.AllowDBNull = false
            Me.Columns.Add(m_dcDenominationID)
            m_dcCount = New DataColumn(FieldNameCount, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
			m_dcCount.AllowDBNull = false
            Me.Columns.Add(m_dcCount)
            m_dcValue = New DataColumn(FieldNameValue, GetType(System.Decimal), Nothing, System.Data.MappingType.Element)
			m_dcValue.AllowDBNull = false
            Me.Columns.Add(m_dcValue)
            m_dcTotalValue = New DataColumn(FieldNameTotalValue, GetType(System.Decimal), Nothing, System.Data.MappingType.Element)
			m_dcTotalValue.AllowDBNull = false
            Me.Columns.Add(m_dcTotalValue)
        End Sub

        ''' <summary>
        ''' Returns a detached row; set all six properties, then pass it to AddPosTillCountsRow.
        ''' </summary>
        Public Function NewPosTillCountsRow() As clsDrPosTillCounts
            Return CType(Me.NewRow, clsDrPosTillCounts)
        End Function

        ''' <summary>
        ''' NewRow calls this, so every row the table creates is a clsDrPosTillCounts, which lets
        ''' the CType casts on e.Row and in NewPosTillCountsRow succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As System.Data.DataRowBuilder) As DataRow
            Return New clsDrPosTillCounts(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrPosTillCounts)
        End Function

        ''' <summary>
        ''' The base call raises the untyped RowChanged event first; the typed event follows only
        ''' when it has a handler, so no event-args object is built otherwise.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            ' PosTillCountsRowChangedEvent is the hidden backing field Visual Basic generates for
            ' the event; it is Nothing while no handler is attached.
            If (Not (Me.PosTillCountsRowChangedEvent) Is Nothing) Then
                RaiseEvent PosTillCountsRowChanged(Me, New clsDtPosTillCountsRowChangeEventArgs(CType(e.Row, clsDrPosTillCounts), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Same pattern as OnRowChanged, before the change is committed to the row.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.PosTillCountsRowChangingEvent) Is Nothing) Then
                RaiseEvent PosTillCountsRowChanging(Me, New clsDtPosTillCountsRowChangeEventArgs(CType(e.Row, clsDrPosTillCounts), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Same pattern for deletions; Action tells handlers which kind of change happened.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.PosTillCountsRowDeletedEvent) Is Nothing) Then
                RaiseEvent PosTillCountsRowDeleted(Me, New clsDtPosTillCountsRowChangeEventArgs(CType(e.Row, clsDrPosTillCounts), e.Action))
            End If
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.PosTillCountsRowDeletingEvent) Is Nothing) Then
                RaiseEvent PosTillCountsRowDeleting(Me, New clsDtPosTillCountsRowChangeEventArgs(CType(e.Row, clsDrPosTillCounts), e.Action))
            End If
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes and accepts in one step, so the row leaves the table instead of
        ''' staying in the Deleted state.
        ''' </summary>
        Public Sub RemovePosTillCountsRow(ByVal row As clsDrPosTillCounts)
            Me.Rows.Remove(row)
        End Sub

        Public Delegate Sub PosTillCountsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosTillCounts.clsDtPosTillCountsRowChangeEventArgs)
    End Class

    ''' <summary>
    ''' Typed row whose properties read and write through the owning table's cached columns.
    ''' </summary>
    Public Class clsDrPosTillCounts
        Inherits System.Data.DataRow

#Region " Class Member Declarations "
        Private m_dtPosTillCounts As clsDtPosTillCounts
#End Region

        ''' <summary>
        ''' Reached only through NewRowFromBuilder; the owning table is captured once here and used
        ''' by every property.
        ''' </summary>
        Friend Sub New(ByVal rb As System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtPosTillCounts = CType(Me.Table, clsDtPosTillCounts)
        End Sub

        Public Property TillCountID() As Integer
            Get
                ' Reading before the column is set, as on a fresh detached row, casts DBNull to
                ' Integer and throws.
                Return CType(Me(Me.m_dtPosTillCounts.TillCountIDColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosTillCounts.TillCountIDColumn) = value
            End Set
        End Property

        Public Property fldSalesShiftID() As Long
            Get
                ' This column is Int64, unlike the other ID columns, which are Int32.
                Return CType(Me(Me.m_dtPosTillCounts.fldSalesShiftIDColumn), long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtPosTillCounts.fldSalesShiftIDColumn) = value
            End Set
        End Property

        Public Property DenominationID() As Integer
            Get
                Return CType(Me(Me.m_dtPosTillCounts.DenominationIDColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosTillCounts.DenominationIDColumn) = value
            End Set
        End Property

        Public Property Count() As Integer
            Get
                Return CType(Me(Me.m_dtPosTillCounts.CountColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosTillCounts.CountColumn) = value
            End Set
        End Property

        Public Property Value() As Decimal
            Get
                Return CType(Me(Me.m_dtPosTillCounts.ValueColumn), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPosTillCounts.ValueColumn) = value
            End Set
        End Property

        Public Property TotalValue() As Decimal
            Get
                Return CType(Me(Me.m_dtPosTillCounts.TotalValueColumn), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPosTillCounts.TotalValueColumn) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Carries the typed row and the DataRowAction for the table's typed change events.
    ''' </summary>
    Public Class clsDtPosTillCountsRowChangeEventArgs
        Inherits System.EventArgs

        Private eventRow As clsDrPosTillCounts
        Private eventAction As System.Data.DataRowAction

        Public Sub New(ByVal row As clsDrPosTillCounts, ByVal action As System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosTillCounts
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class

''' <summary>
''' Typed dataset owning the single PosTillCounts table and handling its designer, XML and
''' serialization behaviour.
''' </summary>
Public Class clsDsPosTillCounts
    Inherits DataSet

#Region " Class Member Declarations "
    Private dtPosTillCounts As clsDbPosTillCounts.clsDtPosTillCounts
    ''' <summary>
    ''' Held in this field rather than in the base class, which is why Clone copies it across
    ''' explicitly.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
#End Region

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        ' InitClass runs between BeginInit and EndInit so the table is added as part of
        ' initialization.
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        ' The handler rebinds the cached table field when a table or relation is removed from the
        ' collections.
        AddHandler Tables.CollectionChanged, schemaChangedHandler
        AddHandler Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, False)
        ' For binary payloads the base constructor has already restored the tables; only the
        ' dataset field is rebound and column caching is skipped with InitVars(False).
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedDelegate As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedDelegate
            AddHandler Me.Relations.CollectionChanged, schemaChangedDelegate
            Return
        End If
        ' The XML path stores the schema as a string under the key "XmlSchema".
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), System.String)
        If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            ' With IncludeSchema the schema is read into a plain dataset first, its PosTillCounts
            ' table is replaced by a typed copy, dataset-level settings are copied, and Merge with
            ' MissingSchemaAction.Add brings in any other tables before InitVars binds the fields.
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("PosTillCounts")) Is Nothing) Then
                Me.Tables.Add(New clsDbPosTillCounts.clsDtPosTillCounts(ds.Tables("PosTillCounts")))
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
            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Row data is loaded only after the schema exists, so this must stay after both schema
        ' branches.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler Tables.CollectionChanged, schemaChangedHandler
        AddHandler Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property PosTillCounts() As clsDbPosTillCounts.clsDtPosTillCounts
        Get
            Return Me.dtPosTillCounts
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(True)> _
    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    ''' <summary>
    ''' Shadowed only to hide the collection from designer serialization; it returns the base
    ''' collection unchanged.
    ''' </summary>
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
        Dim cln As clsDsPosTillCounts = CType(MyBase.Clone, clsDsPosTillCounts)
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
            If (Not (ds.Tables("PosTillCounts")) Is Nothing) Then
                Me.Tables.Add(New clsDbPosTillCounts.clsDtPosTillCounts(ds.Tables("PosTillCounts")))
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
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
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
        Me.dtPosTillCounts = CType(Me.Tables("PosTillCounts"), clsDbPosTillCounts.clsDtPosTillCounts)
        If (initTable = True) Then
            If (Not (Me.dtPosTillCounts) Is Nothing) Then
                Me.dtPosTillCounts.InitVars()
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        Me.DataSetName = "PosTillCounts"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PosTillCounts.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
        Me.dtPosTillCounts = New clsDbPosTillCounts.clsDtPosTillCounts()
        Me.Tables.Add(Me.dtPosTillCounts)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializePosTillCounts() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsPosTillCounts = New clsDsPosTillCounts()
        Dim type As System.Xml.Schema.XmlSchemaComplexType = New System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As System.Xml.Schema.XmlSchemaSequence = New System.Xml.Schema.XmlSchemaSequence()
        Dim any As System.Xml.Schema.XmlSchemaAny = New System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As XmlSchema = ds.GetSchemaSerializable
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As New System.IO.MemoryStream()
            Dim s2 As New System.IO.MemoryStream()
            Try
                Dim schema As System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Equal length is a cheap first filter before the byte-by-byte comparison.
                    If s1.Length = s2.Length Then
                        s1.Position = 0
                        s2.Position = 0

                        ' Advances both streams together until the end or the first differing
                        ' byte. With two 100-byte schemas differing at the 40th byte, the loop
                        ' stops with s1.Position at 40, not 100.
                        Do While s1.Position <> s1.Length _
                            AndAlso s1.ReadByte = s2.ReadByte

                        Loop


                        ' Reaching the end means every byte matched, so the identical schema is
                        ' already in the set and is not added again.
                        If s1.Position = s1.Length Then
                            Return type
                        End If
                    End If

                Loop
            Finally
                ' Runs also on the early Return inside the loop, so both memory streams are closed
                ' on every path.
                If (Not (s1) Is Nothing) Then
                    s1.Close()
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close()
                End If
            End Try
        End If
        ' No identical schema was found for the namespace, or the namespace was absent, so the
        ' dataset's schema is added.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' Same signature as the table's handler delegate, declared at dataset level.
    ''' </summary>
    Public Delegate Sub PosTillCountsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbPosTillCounts.clsDtPosTillCountsRowChangeEventArgs)
End Class
