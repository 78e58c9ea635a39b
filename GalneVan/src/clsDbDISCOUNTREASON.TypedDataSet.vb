' Wraps one DISCOUNTREASON table in a typed DataSet that keeps its cached table field in step with
' the Tables collection and carries its own schema when serialized. Construction runs InitClass
' between BeginInit and EndInit. Binary or XML deserialization rebuilds the table from the stored
' schema and then calls InitVars to re-point the field. InitVars must run after anything that may
' replace or remove the table, which is why Clone, ReadXmlSerializable and the SchemaChanged
' handler all lead to it. The shared GetTypedDataSetSchema publishes the schema to an XmlSchemaSet
' and skips adding a byte-identical copy a second time.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema

#If False Then ' the older ALLCAPS version of this class stays out (README)
Partial Public NotInheritable Class clsDbDISCOUNTREASON
    Partial Public Class clsDtDISCOUNTREASON
        Inherits TypedTableBase(Of clsDrDISCOUNTREASON)

        Public Overloads Sub AddDISCOUNTREASONRow(ByVal row As clsDrDISCOUNTREASON)
            Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Fills a fresh row through ItemArray with the three values in column order (ID,
        ''' description, active) and appends it, so the order of the arguments must match the column
        ''' order set up in InitClass.
        ''' </summary>
        Public Overloads Function AddDISCOUNTREASONRow(ByVal fldDiscountResonID As Int64, ByVal fldDiscountResonDescription As String, ByVal fldDiscountResonActive As Boolean) As clsDrDISCOUNTREASON
            Dim rowclsDrDISCOUNTREASON As clsDrDISCOUNTREASON = CType(NewRow, clsDrDISCOUNTREASON)
            Dim columnValuesArray() As Object = New Object() {fldDiscountResonID, fldDiscountResonDescription, fldDiscountResonActive}
            rowclsDrDISCOUNTREASON.ItemArray = columnValuesArray
            Rows.Add(rowclsDrDISCOUNTREASON)
            Return rowclsDrDISCOUNTREASON
        End Function

        ''' <summary>
        ''' MyBase.Clone copies the columns but not the cached column fields, so InitVars re-reads
        ''' them by name from the clone's own Columns.
        ''' </summary>
        Public Overrides Function Clone() As DataTable
            Dim cln As clsDtDISCOUNTREASON = CType(MyBase.Clone, clsDtDISCOUNTREASON)
            cln.InitVars()
            Return cln
        End Function

        ''' <summary>
        ''' Lets the base Clone and copy machinery create this typed table instead of a plain
        ''' DataTable.
        ''' </summary>
        Protected Overrides Function CreateInstance() As DataTable
            Return New clsDtDISCOUNTREASON
        End Function

        ''' <summary>
        ''' Looks up existing columns by name rather than creating them, so it only works once the
        ''' table already holds its columns, as after Clone.
        ''' </summary>
        Friend Sub InitVars()
            m_dcfldDiscountResonID = MyBase.Columns(clsDbDISCOUNTREASON.FieldNamefldDiscountResonID)
            m_dcfldDiscountResonDescription = MyBase.Columns(clsDbDISCOUNTREASON.FieldNamefldDiscountResonDescription)
            m_dcfldDiscountResonActive = MyBase.Columns(clsDbDISCOUNTREASON.FieldNamefldDiscountResonActive)
        End Sub

        ''' <summary>
        ''' Builds the three columns in the order ID, description, active, each with AllowDBNull
        ''' False; AddDISCOUNTREASONRow depends on that order when it assigns ItemArray.
        ''' </summary>
        Private Sub InitClass()
            m_dcfldDiscountResonID = New DataColumn(clsDbDISCOUNTREASON.FieldNamefldDiscountResonID, GetType(System.Int64), Nothing, System.Data.MappingType.Element)
            m_dcfldDiscountResonID.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldDiscountResonID)
            m_dcfldDiscountResonDescription = New DataColumn(clsDbDISCOUNTREASON.FieldNamefldDiscountResonDescription, GetType(System.String), Nothing, System.Data.MappingType.Element)
            m_dcfldDiscountResonDescription.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldDiscountResonDescription)
            m_dcfldDiscountResonActive = New DataColumn(clsDbDISCOUNTREASON.FieldNamefldDiscountResonActive, GetType(System.Boolean), Nothing, System.Data.MappingType.Element)
            m_dcfldDiscountResonActive.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldDiscountResonActive)
        End Sub

        Public Function NewDISCOUNTREASONRow() As clsDrDISCOUNTREASON
            Return CType(MyBase.NewRow, clsDrDISCOUNTREASON)
        End Function

        ''' <summary>
        ''' The base table calls this for every new row, so each row of this table is the typed row
        ''' class and the casts in NewDISCOUNTREASONRow and the event overrides hold.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New clsDrDISCOUNTREASON(builder)
        End Function

        Protected Overrides Function GetRowType() As System.Type
            Return GetType(clsDrDISCOUNTREASON)
        End Function

        ''' <summary>
        ''' Each of these overrides lets the base raise its untyped event first, then raises the
        ''' typed event with the row cast to the typed row class and the same action.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent DISCOUNTREASONRowChanged(Me, New clsDtDISCOUNTREASONRowChangeEventArgs(CType(e.Row, clsDrDISCOUNTREASON), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent DISCOUNTREASONRowChanging(Me, New clsDtDISCOUNTREASONRowChangeEventArgs(CType(e.Row, clsDrDISCOUNTREASON), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent DISCOUNTREASONRowDeleted(Me, New clsDtDISCOUNTREASONRowChangeEventArgs(CType(e.Row, clsDrDISCOUNTREASON), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent DISCOUNTREASONRowDeleting(Me, New clsDtDISCOUNTREASONRowChangeEventArgs(CType(e.Row, clsDrDISCOUNTREASON), e.Action))
        End Sub

        Public Sub RemoveDISCOUNTREASONRow(ByVal row As clsDrDISCOUNTREASON)
            Rows.Remove(row)
        End Sub

        Public Delegate Sub DISCOUNTREASONRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbDISCOUNTREASON.clsDtDISCOUNTREASONRowChangeEventArgs)

    End Class

    Public Class clsDrDISCOUNTREASON
        Inherits DataRow

        Private m_dtDISCOUNTREASON As clsDtDISCOUNTREASON

        ''' <summary>
        ''' Caches the owning table once so the property accessors can reach its typed column fields
        ''' without casting Me.Table on every access.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)
            m_dtDISCOUNTREASON = CType(Me.Table, clsDtDISCOUNTREASON)
        End Sub

        ''' <summary>
        ''' Each getter casts the stored value directly; on a new row whose value was never set, the
        ''' stored value is DBNull and the cast throws.
        ''' </summary>
        Public Property fldDiscountResonID() As Int64
            Get
                Return CType(Me(m_dtDISCOUNTREASON.fldDiscountResonIDColumn), Int64)
            End Get
            Set(ByVal value As Int64)
                Me(m_dtDISCOUNTREASON.fldDiscountResonIDColumn) = value
            End Set
        End Property

        Public Property fldDiscountResonDescription() As String
            Get
                Return CType(Me(m_dtDISCOUNTREASON.fldDiscountResonDescriptionColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtDISCOUNTREASON.fldDiscountResonDescriptionColumn) = value
            End Set
        End Property

        Public Property fldDiscountResonActive() As Boolean
            Get
                Return CType(Me(m_dtDISCOUNTREASON.fldDiscountResonActiveColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(m_dtDISCOUNTREASON.fldDiscountResonActiveColumn) = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Carries the typed row and the DataRowAction for the typed row events; both are fixed at
    ''' construction and exposed read-only.
    ''' </summary>
    Public Class clsDtDISCOUNTREASONRowChangeEventArgs
        Inherits EventArgs

        Private eventRow As clsDrDISCOUNTREASON
        Private eventAction As DataRowAction

        Public Sub New(ByVal row As clsDrDISCOUNTREASON, ByVal action As DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrDISCOUNTREASON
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
#End If

Public Class clsDsDISCOUNTREASON
    Inherits DataSet

    ''' <summary>
    ''' Cached reference to the table named DISCOUNTREASON in Tables; InitVars re-reads it, and it
    ''' is Nothing whenever no such table is present.
    ''' </summary>
    Private dtDISCOUNTREASON As clsDbDISCOUNTREASON.clsDtDISCOUNTREASON

    ''' <summary>
    ''' Starts at IncludeSchema so serialization embeds the schema; Clone copies the current value
    ''' to the clone.
    ''' </summary>
    Private _schemaSerializationMode As SchemaSerializationMode = SchemaSerializationMode.IncludeSchema

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Sub New()
        MyBase.New()
        ' The handlers are attached only after InitClass has added the table; from then on,
        ' removing a table or relation makes SchemaChanged call InitVars.
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' The base is told not to construct the schema itself, so one of the branches below has to
        ' restore it before row data is read.
        MyBase.New(info, context, False)
        ' In the binary format only the cached field and the handlers are set up before returning;
        ' InitVars(False) skips refreshing the table's column fields.
        If (IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The XmlSchema entry holds the schema as a string. With IncludeSchema it is parsed into a
        ' scratch DataSet, a typed table is built from its DISCOUNTREASON table if present, the
        ' set-level settings are copied, and Merge with MissingSchemaAction.Add brings in any
        ' other tables; otherwise the schema is read straight into this set.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(System.String)), String)
        If (DetermineSchemaSerializationMode(info, context) = SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("DISCOUNTREASON")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON(ds.Tables("DISCOUNTREASON")))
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
        ' Row data is loaded only after the schema exists, because it has to land in the columns
        ' set up above.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    ''' <summary>
    ''' Returns the cached field, so it is only current after InitVars has run for the latest table.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property DISCOUNTREASON() As clsDbDISCOUNTREASON.clsDtDISCOUNTREASON
        Get
            Return Me.dtDISCOUNTREASON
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
    ''' Hidden from designer serialization, matching ShouldSerializeTables and
    ''' ShouldSerializeRelations returning False, so the designer does not write the collections
    ''' out.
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
        ' The cloned set holds its own table object, so InitVars re-points the cached field to it,
        ' and the mode set on this instance is copied over explicitly.
        Dim cln As clsDsDISCOUNTREASON = CType(MyBase.Clone, clsDsDISCOUNTREASON)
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
        ' With IncludeSchema the set is reset and refilled from a scratch DataSet, the same way
        ' the serialization constructor does it; otherwise the XML is read straight in. Both paths
        ' end in InitVars because the table object may have been replaced.
        If (Me.DetermineSchemaSerializationMode(reader) = SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("DISCOUNTREASON")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON(ds.Tables("DISCOUNTREASON")))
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
        ' Writes this set's schema to memory, rewinds to the start, and parses it back into an
        ' XmlSchema object.
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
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
        ' A missing table leaves the field Nothing, which the check below tolerates; a table of
        ' that name that is not the typed class makes the cast fail.
        Me.dtDISCOUNTREASON = CType(MyBase.Tables("DISCOUNTREASON"), clsDbDISCOUNTREASON.clsDtDISCOUNTREASON)
        If (initTable = True) Then
            If (Not (Me.dtDISCOUNTREASON) Is Nothing) Then
                Me.dtDISCOUNTREASON.InitVars()
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitClass()
        Me.DataSetName = "DISCOUNTREASON"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/DISCOUNTREASON.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema
        Me.dtDISCOUNTREASON = New clsDbDISCOUNTREASON.clsDtDISCOUNTREASON()
        MyBase.Tables.Add(Me.dtDISCOUNTREASON)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Function ShouldSerializeDISCOUNTREASON() As Boolean
        Return False
    End Function

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals are handled, since they can leave the cached field pointing at a table no
        ' longer in the set; additions are ignored.
        If (e.Action = System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
        Dim ds As clsDsDISCOUNTREASON = New clsDsDISCOUNTREASON()
        Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
        Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
        Dim any As XmlSchemaAny = New XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As XmlSchema = ds.GetSchemaSerializable
        ' When xs already has schemas for this namespace, each one is written out and compared
        ' byte for byte with this set's schema, so repeated calls do not add a duplicate. For
        ' example, if both streams are 812 bytes and every byte matches, the inner loop leaves
        ' s1.Position at 812 and the type is returned without adding.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Try
                Dim schema As XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, XmlSchema)
                    ' s2 is emptied before each candidate is written, so its length reflects only
                    ' that schema.
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        ' Stops at the first differing byte or at the end of s1; only reaching the
                        ' end counts as a match.
                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))


                        Loop
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If

                Loop
            Finally
                ' Runs whether the search returns early on a match or finishes without one.
                If (Not (s1) Is Nothing) Then
                    s1.Close()
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close()
                End If
            End Try
        End If
        ' Reached when xs had no schema for the namespace or none of its schemas matched byte for
        ' byte.
        xs.Add(dsSchema)
        Return type
    End Function

    Public Delegate Sub DISCOUNTREASONRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbDISCOUNTREASON.clsDtDISCOUNTREASONRowChangeEventArgs)

End Class
