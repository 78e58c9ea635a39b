Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.ComponentModel


Partial Public NotInheritable Class clsDbSaleProductRefunds
    Partial Public Class clsDtSaleProductRefunds
        Inherits TypedTableBase(Of clsDrSaleProductRefunds)

        Private m_dcSaleProductRefundID As DataColumn

        Private m_dcSaleID As DataColumn

        Private m_dcSaleProductID As DataColumn

        Private m_dcRefundReason As DataColumn

        Public Event SaleProductRefundsRowDeleting As SaleProductRefundsRowChangeEventHandler

        Public Event SaleProductRefundsRowDeleted As SaleProductRefundsRowChangeEventHandler

        Overloads Sub AddSaleProductRefundsRow(ByVal row As clsDrSaleProductRefunds)
            Me.Rows.Add(row)
        End Sub

        Overloads Function AddSaleProductRefundsRow(ByVal SaleProductRefundID As Integer, ByVal SaleID As Integer, ByVal SaleProductID As Integer, ByVal RefundReason As String) As clsDrSaleProductRefunds
            Dim rowclsDrSaleProductRefunds As clsDrSaleProductRefunds = CType(Me.NewRow, clsDrSaleProductRefunds)
            Dim columnValuesArray() As Object = New Object() {SaleProductRefundID, SaleID, SaleProductID, RefundReason}
            rowclsDrSaleProductRefunds.ItemArray = columnValuesArray
            Me.Rows.Add(rowclsDrSaleProductRefunds)
            Return rowclsDrSaleProductRefunds
        End Function

        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtSaleProductRefunds = CType(MyBase.Clone, clsDtSaleProductRefunds)
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtSaleProductRefunds()
        End Function

        Friend Sub InitVars()
            Me.m_dcSaleProductRefundID = MyBase.Columns(FieldNameSaleProductRefundID)
            Me.m_dcSaleID = MyBase.Columns(FieldNameSaleID)
            Me.m_dcSaleProductID = MyBase.Columns(FieldNameSaleProductID)
            Me.m_dcRefundReason = MyBase.Columns(FieldNameRefundReason)
        End Sub

        Private Sub InitClass()
            Me.m_dcSaleProductRefundID = New DataColumn(FieldNameSaleProductRefundID, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcSaleProductRefundID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcSaleProductRefundID)
            Me.m_dcSaleID = New DataColumn(FieldNameSaleID, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcSaleID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcSaleID)
            Me.m_dcSaleProductID = New DataColumn(FieldNameSaleProductID, GetType(Integer), Nothing, System.Data.MappingType.Element)
            Me.m_dcSaleProductID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcSaleProductID)
            Me.m_dcRefundReason = New DataColumn(FieldNameRefundReason, GetType(String), Nothing, System.Data.MappingType.Element)
            Me.m_dcRefundReason.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcRefundReason)
        End Sub

        Public Function NewSaleProductRefundsRow() As clsDrSaleProductRefunds
            Return CType(Me.NewRow, clsDrSaleProductRefunds)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrSaleProductRefunds(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrSaleProductRefunds)
        End Function

        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent SaleProductRefundsRowChanged(Me, New clsDtSaleProductRefundsRowChangeEventArgs(CType(e.Row, clsDrSaleProductRefunds), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent SaleProductRefundsRowChanging(Me, New clsDtSaleProductRefundsRowChangeEventArgs(CType(e.Row, clsDrSaleProductRefunds), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent SaleProductRefundsRowDeleted(Me, New clsDtSaleProductRefundsRowChangeEventArgs(CType(e.Row, clsDrSaleProductRefunds), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent SaleProductRefundsRowDeleting(Me, New clsDtSaleProductRefundsRowChangeEventArgs(CType(e.Row, clsDrSaleProductRefunds), e.Action))
        End Sub

        Public Sub RemoveSaleProductRefundsRow(ByVal row As clsDrSaleProductRefunds)
            Me.Rows.Remove(row)
        End Sub

        Public Delegate Sub SaleProductRefundsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbSaleProductRefunds.clsDtSaleProductRefundsRowChangeEventArgs)
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class clsDrSaleProductRefunds
        Inherits DataRow

        Private m_dtSaleProductRefunds As clsDtSaleProductRefunds

        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtSaleProductRefunds = CType(Me.Table, clsDtSaleProductRefunds)
        End Sub

        Public Property SaleProductRefundID() As Integer
            Get
                Return CType(Me(Me.m_dtSaleProductRefunds.SaleProductRefundIDColumn), Integer)
            End Get
            Set
                Me(Me.m_dtSaleProductRefunds.SaleProductRefundIDColumn) = value
            End Set
        End Property

        Public Property SaleID() As Integer
            Get
                Return CType(Me(Me.m_dtSaleProductRefunds.SaleIDColumn), Integer)
            End Get
            Set
                Me(Me.m_dtSaleProductRefunds.SaleIDColumn) = value
            End Set
        End Property

        Public Property SaleProductID() As Integer
            Get
                Return CType(Me(Me.m_dtSaleProductRefunds.SaleProductIDColumn), Integer)
            End Get
            Set
                Me(Me.m_dtSaleProductRefunds.SaleProductIDColumn) = value
            End Set
        End Property

        Public Property RefundReason() As String
            Get
                Return CType(Me(Me.m_dtSaleProductRefunds.RefundReasonColumn), String)
            End Get
            Set
                Me(Me.m_dtSaleProductRefunds.RefundReasonColumn) = value
            End Set
        End Property

    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class clsDtSaleProductRefundsRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrSaleProductRefunds

        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrSaleProductRefunds, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrSaleProductRefunds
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

Public Class clsDsSaleProductRefunds
    Inherits DataSet

    Private dtSaleProductRefunds As clsDbSaleProductRefunds.clsDtSaleProductRefunds

    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema

    <System.Diagnostics.DebuggerStepThrough()>
    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, False)
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        If (Me.DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("SaleProductRefunds")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbSaleProductRefunds.clsDtSaleProductRefunds(ds.Tables("SaleProductRefunds")))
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
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <System.ComponentModel.BrowsableAttribute(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>
    Public ReadOnly Property SaleProductRefunds() As clsDbSaleProductRefunds.clsDtSaleProductRefunds
        Get
            Return Me.dtSaleProductRefunds
        End Get
    End Property

    <System.ComponentModel.BrowsableAttribute(True), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    Public Overrides Property SchemaSerializationMode() As SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(value As SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property


    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Tables() As DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Relations() As DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Public Overrides Function Clone() As DataSet
        Dim cln As clsDsSaleProductRefunds = CType(MyBase.Clone, clsDsSaleProductRefunds)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("SaleProductRefunds")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbSaleProductRefunds.clsDtSaleProductRefunds(ds.Tables("SaleProductRefunds")))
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

    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Function GetSchemaSerializable() As System.Xml.Schema.XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return System.Xml.Schema.XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function

    <System.Diagnostics.DebuggerStepThrough()>
    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.dtSaleProductRefunds = CType(MyBase.Tables("SaleProductRefunds"), clsDbSaleProductRefunds.clsDtSaleProductRefunds)
        If (initTable = True) Then
            If (Not (Me.dtSaleProductRefunds) Is Nothing) Then
                Me.dtSaleProductRefunds.InitVars()
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitClass()
        Me.DataSetName = "SaleProductRefunds"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/SaleProductRefunds.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
        Me.dtSaleProductRefunds = New clsDbSaleProductRefunds.clsDtSaleProductRefunds()
        MyBase.Tables.Add(Me.dtSaleProductRefunds)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Function ShouldSerializeSaleProductRefunds() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Public Shared Function GetTypedDataSetSchema(ByVal xs As System.Xml.Schema.XmlSchemaSet) As System.Xml.Schema.XmlSchemaComplexType
        Dim ds As clsDsSaleProductRefunds = New clsDsSaleProductRefunds()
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
                    schema = CType(schemas.Current, System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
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
        xs.Add(dsSchema)
        Return type
    End Function

    Public Delegate Sub SaleProductRefundsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbSaleProductRefunds.clsDtSaleProductRefundsRowChangeEventArgs)
End Class
