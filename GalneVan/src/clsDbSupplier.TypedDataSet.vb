' Defines a strongly typed in-memory supplier table, its row type and event arguments, plus a
' DataSet that holds that table under the name "Supplier". clsDtSupplier builds or rebinds its
' columns and creates clsDrSupplier rows, which read and write each field through cached column
' references. clsDsSupplier creates the table, keeps the field dtSupplier pointing at it, and
' calls InitVars to re-point that field and the table's column fields whenever the table is
' rebuilt. Table rebuilds happen on clone, binary or XML deserialization, and removal from the
' Tables collection.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml
Imports System.Xml.Schema

Partial Public NotInheritable Class clsDbSupplier

    Partial Public Class clsDtSupplier
        Inherits TypedTableBase(Of clsDbSupplier.clsDrSupplier)

#Region " Column Vars "



#End Region


        ''' <summary>
        ''' Re-points each cached column field to the column of the same name already in the Columns
        ''' collection. Call it after the column objects are replaced, as on clone or
        ''' deserialization, or the typed row properties will index columns that no longer belong to
        ''' this table.
        ''' </summary>
        Friend Sub InitVars()

            m_dcfldSupplierCode = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierCode)
            m_dcfldSupplierName = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierName)
            m_dcfldSupplierAddress = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierAddress)
            m_dcfldSupplierCity = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierCity)
            m_dcfldSupplierPostCode = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierPostCode)
            m_dcfldSupplierTel = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierTel)
            m_dcfldSupplierFax = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierFax)
            m_dcfldSupplierEmail = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierEmail)
            m_dcfldSupplierWeb = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierWeb)
            m_dcfldSupplierABN = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierABN)
            m_dcfldSupplierContact1 = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierContact1)
            m_dcfldSupplierContact2 = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierContact2)
            m_dcfldSupplierActive = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierActive)
            m_dcfldSupplierState = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierState)
            m_dcfldSupplierTerms = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierTerms)
            m_dcfldSupplierExcludeExport = MyBase.Columns(clsDbSupplier.FieldNamefldSupplierExcludeExport)

        End Sub


        ''' <summary>
        ''' Builds the schema from scratch by creating and adding all sixteen columns. Only
        ''' fldSupplierTerms and fldSupplierExcludeExport accept DBNull; every other column rejects
        ''' a null value when a row is added or edited.
        ''' </summary>
        Private Sub InitClass()

            ' Each column is created with no expression and MappingType.Element, so it is written
            ' to XML as a child element rather than an attribute.
            m_dcfldSupplierCode = New DataColumn(clsDbSupplier.FieldNamefldSupplierCode, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierCode.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierCode)

            m_dcfldSupplierName = New DataColumn(clsDbSupplier.FieldNamefldSupplierName, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierName.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierName)

            m_dcfldSupplierAddress = New DataColumn(clsDbSupplier.FieldNamefldSupplierAddress, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierAddress.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierAddress)

            m_dcfldSupplierCity = New DataColumn(clsDbSupplier.FieldNamefldSupplierCity, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierCity.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierCity)

            m_dcfldSupplierPostCode = New DataColumn(clsDbSupplier.FieldNamefldSupplierPostCode, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierPostCode.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierPostCode)

            m_dcfldSupplierTel = New DataColumn(clsDbSupplier.FieldNamefldSupplierTel, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierTel.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierTel)

            m_dcfldSupplierFax = New DataColumn(clsDbSupplier.FieldNamefldSupplierFax, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierFax.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierFax)

            m_dcfldSupplierEmail = New DataColumn(clsDbSupplier.FieldNamefldSupplierEmail, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierEmail.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierEmail)

            m_dcfldSupplierWeb = New DataColumn(clsDbSupplier.FieldNamefldSupplierWeb, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierWeb.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierWeb)

            m_dcfldSupplierABN = New DataColumn(clsDbSupplier.FieldNamefldSupplierABN, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierABN.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierABN)

            m_dcfldSupplierContact1 = New DataColumn(clsDbSupplier.FieldNamefldSupplierContact1, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierContact1.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierContact1)

            m_dcfldSupplierContact2 = New DataColumn(clsDbSupplier.FieldNamefldSupplierContact2, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierContact2.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierContact2)

            ' Active is the first Boolean column; the rest before it are strings, so their getters
            ' cast to String and this one to Boolean.
            m_dcfldSupplierActive = New DataColumn(clsDbSupplier.FieldNamefldSupplierActive, GetType(Boolean), Nothing, MappingType.Element)
            m_dcfldSupplierActive.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierActive)

            m_dcfldSupplierState = New DataColumn(clsDbSupplier.FieldNamefldSupplierState, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierState.AllowDBNull = False
            MyBase.Columns.Add(m_dcfldSupplierState)

            ' Terms and ExcludeExport are the nullable columns, which is why clsDrSupplier gives
            ' them Is...Null and Set...Null helpers.
            m_dcfldSupplierTerms = New DataColumn(clsDbSupplier.FieldNamefldSupplierTerms, GetType(String), Nothing, MappingType.Element)
            m_dcfldSupplierTerms.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldSupplierTerms)

            m_dcfldSupplierExcludeExport = New DataColumn(clsDbSupplier.FieldNamefldSupplierExcludeExport, GetType(Boolean), Nothing, MappingType.Element)
            m_dcfldSupplierExcludeExport.AllowDBNull = True
            MyBase.Columns.Add(m_dcfldSupplierExcludeExport)

        End Sub


        ''' <summary>
        ''' NewRow goes through NewRowFromBuilder, so the cast always succeeds. The returned row is
        ''' detached until it is added to Rows.
        ''' </summary>
        Public Function NewSupplierRow() As clsDrSupplier

            Return CType(Me.NewRow, clsDrSupplier)

        End Function


        ''' <summary>
        ''' DataTable calls this for every new row, which makes each row in this table a
        ''' clsDrSupplier.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow

            Return New clsDrSupplier(builder)

        End Function


        ''' <summary>
        ''' Lets the base table know the row class, for example when it creates arrays of rows.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type

            Return GetType(clsDrSupplier)

        End Function


        ''' <summary>
        ''' Runs the base handling first, so the plain RowChanged event fires before the typed one.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)

            MyBase.OnRowChanged(e)

            ' Checks the event's backing delegate so no event-args object is created when nobody
            ' is listening; the cast of e.Row holds because every row comes from
            ' NewRowFromBuilder.
            If Not (Me.SupplierRowChangedEvent Is Nothing) Then
                RaiseEvent SupplierRowChanged(Me, New clsDtSupplierRowChangeEventArgs(CType(e.Row, clsDrSupplier), e.Action))
            End If

        End Sub


        ''' <summary>
        ''' Same pattern as OnRowChanged, for the event raised before a change is committed; a
        ''' handler that throws here cancels the change.
        ''' </summary>
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)

            MyBase.OnRowChanging(e)

            If Not (Me.SupplierRowChangingEvent Is Nothing) Then
                RaiseEvent SupplierRowChanging(Me, New clsDtSupplierRowChangeEventArgs(CType(e.Row, clsDrSupplier), e.Action))
            End If

        End Sub


        ''' <summary>
        ''' Typed counterpart of RowDeleted; e.Row is already in the Deleted state, so its current
        ''' values can no longer be read.
        ''' </summary>
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)

            MyBase.OnRowDeleted(e)

            If Not (Me.SupplierRowDeletedEvent Is Nothing) Then
                RaiseEvent SupplierRowDeleted(Me, New clsDtSupplierRowChangeEventArgs(CType(e.Row, clsDrSupplier), e.Action))
            End If

        End Sub


        ''' <summary>
        ''' Typed counterpart of RowDeleting, raised while the row can still be read.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)

            MyBase.OnRowDeleting(e)

            If Not (Me.SupplierRowDeletingEvent Is Nothing) Then
                RaiseEvent SupplierRowDeleting(Me, New clsDtSupplierRowChangeEventArgs(CType(e.Row, clsDrSupplier), e.Action))
            End If

        End Sub


        ''' <summary>
        ''' Rows.Remove takes the row out of the collection entirely instead of marking it Deleted,
        ''' so no delete is recorded for a later update; use row.Delete for that.
        ''' </summary>
        Public Sub RemoveSupplierRow(ByVal row As clsDrSupplier)

            Me.Rows.Remove(row)

        End Sub



        ''' <summary>
        ''' Signature for handlers of the typed row-change events, receiving the typed row and its
        ''' DataRowAction.
        ''' </summary>
        Public Delegate Sub SupplierRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtSupplierRowChangeEventArgs)

    End Class


    ''' <summary>
    ''' Typed row whose properties wrap the base indexer, casting the stored object to the column's
    ''' type.
    ''' </summary>
    Public Class clsDrSupplier
        Inherits DataRow

        ''' <summary>
        ''' The owning table, cached once so each property can reach its column field without
        ''' casting Me.Table every time.
        ''' </summary>
        Private m_dtSupplier As clsDtSupplier


        ''' <summary>
        ''' Called only through NewRowFromBuilder, so Me.Table is always a clsDtSupplier here.
        ''' </summary>
        Friend Sub New(ByVal rb As DataRowBuilder)
            MyBase.New(rb)

            m_dtSupplier = CType(Me.Table, clsDtSupplier)

        End Sub


        ''' <summary>
        ''' Indexing by the DataColumn object rather than by name avoids a name lookup per access;
        ''' this relies on InitVars having bound the column to this table.
        ''' </summary>
        Public Property fldSupplierCode As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierCodeColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierCodeColumn) = value
            End Set
        End Property


        Public Property fldSupplierName As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierNameColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierNameColumn) = value
            End Set
        End Property


        Public Property fldSupplierAddress As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierAddressColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierAddressColumn) = value
            End Set
        End Property


        Public Property fldSupplierCity As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierCityColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierCityColumn) = value
            End Set
        End Property


        Public Property fldSupplierPostCode As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierPostCodeColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierPostCodeColumn) = value
            End Set
        End Property


        Public Property fldSupplierTel As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierTelColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierTelColumn) = value
            End Set
        End Property


        Public Property fldSupplierFax As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierFaxColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierFaxColumn) = value
            End Set
        End Property


        Public Property fldSupplierEmail As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierEmailColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierEmailColumn) = value
            End Set
        End Property


        Public Property fldSupplierWeb As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierWebColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierWebColumn) = value
            End Set
        End Property


        Public Property fldSupplierABN As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierABNColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierABNColumn) = value
            End Set
        End Property


        Public Property fldSupplierContact1 As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierContact1Column), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierContact1Column) = value
            End Set
        End Property


        Public Property fldSupplierContact2 As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierContact2Column), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierContact2Column) = value
            End Set
        End Property


        ''' <summary>
        ''' Boolean column; the setter boxes the value and the getter unboxes it with CType.
        ''' </summary>
        Public Property fldSupplierActive As Boolean
            Get
                Return CType(Me(m_dtSupplier.fldSupplierActiveColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(m_dtSupplier.fldSupplierActiveColumn) = value
            End Set
        End Property


        Public Property fldSupplierState As String
            Get
                Return CType(Me(m_dtSupplier.fldSupplierStateColumn), String)
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierStateColumn) = value
            End Set
        End Property


        ''' <summary>
        ''' A nullable column. Reading it while it holds DBNull makes the cast fail, and the getter
        ''' reports that as a StrongTypingException. Callers should test IsfldSupplierTermsNull
        ''' first.
        ''' </summary>
        Public Property fldSupplierTerms As String
            Get
                ' Only InvalidCastException is caught, so other errors from the indexer, such as
                ' reading a Deleted row, propagate unchanged.
                Try
                    Return CType(Me(m_dtSupplier.fldSupplierTermsColumn), String)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldSupplierTerms' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(m_dtSupplier.fldSupplierTermsColumn) = value
            End Set
        End Property


        ''' <summary>
        ''' Returns True when the Terms column holds DBNull, which is the only case where the getter
        ''' throws.
        ''' </summary>
        Public Function IsfldSupplierTermsNull() As Boolean

            Return Me.IsNull(m_dtSupplier.fldSupplierTermsColumn)

        End Function


        ''' <summary>
        ''' Stores DBNull rather than Nothing, which is what IsNull tests for.
        ''' </summary>
        Public Sub SetfldSupplierTermsNull()

            Me(m_dtSupplier.fldSupplierTermsColumn) = System.Convert.DBNull

        End Sub


        ''' <summary>
        ''' Same null handling as fldSupplierTerms, for a Boolean that may be absent; a DBNull value
        ''' cannot unbox to Boolean.
        ''' </summary>
        Public Property fldSupplierExcludeExport As Boolean
            Get
                Try
                    Return CType(Me(m_dtSupplier.fldSupplierExcludeExportColumn), Boolean)
                Catch e As InvalidCastException
                    Throw New StrongTypingException("The value for column 'fldSupplierExcludeExport' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Boolean)
                Me(m_dtSupplier.fldSupplierExcludeExportColumn) = value
            End Set
        End Property


        ''' <summary>
        ''' Check this before reading fldSupplierExcludeExport to avoid the StrongTypingException.
        ''' </summary>
        Public Function IsfldSupplierExcludeExportNull() As Boolean

            Return Me.IsNull(m_dtSupplier.fldSupplierExcludeExportColumn)

        End Function


        Public Sub SetfldSupplierExcludeExportNull()

            Me(m_dtSupplier.fldSupplierExcludeExportColumn) = System.Convert.DBNull

        End Sub


    End Class


    ' Row Change Event Argument class 
    Public Class clsDtSupplierRowChangeEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' The row and action are set once in the constructor and only exposed read-only, so
        ''' handlers cannot alter them.
        ''' </summary>
        Private eventRow As clsDrSupplier
        Private eventAction As DataRowAction


        ''' <summary>
        ''' Captures the typed row and the action (Add, Change, Delete, Commit and so on) that the
        ''' table reported.
        ''' </summary>
        Public Sub New(ByVal row As clsDrSupplier, ByVal action As DataRowAction)
            MyBase.New()
            eventRow = row
            eventAction = action
        End Sub


        Public ReadOnly Property Row As clsDrSupplier
            Get
                Return eventRow
            End Get
        End Property


        Public ReadOnly Property Action As DataRowAction
            Get
                Return eventAction
            End Get
        End Property

    End Class

End Class

''' <summary>
''' Typed DataSet holding one Supplier table. The field dtSupplier must be re-pointed by InitVars
''' whenever the underlying table object changes.
''' </summary>
Public Class clsDsSupplier
    Inherits DataSet

    ''' <summary>
    ''' Cached reference to the Supplier table. It becomes Nothing if that table is removed from
    ''' Tables, because SchemaChanged then calls InitVars.
    ''' </summary>
    Private dtSupplier As clsDbSupplier.clsDtSupplier

    ''' <summary>
    ''' Starts as IncludeSchema, so serialized output carries the schema alongside the data unless a
    ''' caller changes it.
    ''' </summary>
    Private _schemaSerializationMode As System.Data.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema


#Region " Constructors "


    ''' <summary>
    ''' Schema setup runs between BeginInit and EndInit. The collection handlers are attached only
    ''' after InitClass adds the table, so that addition does not trigger SchemaChanged.
    ''' </summary>
    <DebuggerStepThrough()> Public Sub New()
        MyBase.New()
        ' Defers constraint and column checks until EndInit, when all columns exist.
        Me.BeginInit()
        Me.InitClass()
        ' One handler serves both Tables and Relations; it only reacts to removals.
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()

    End Sub


    ''' <summary>
    ''' Deserialization constructor. The base call passes False so the base does not build the
    ''' schema itself; this method rebuilds it according to how the data was serialized.
    ''' </summary>
    <DebuggerStepThrough()> Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context, False)
        ' For binary serialization the base has already restored the tables, so only the
        ' dtSupplier field is bound. InitVars(False) skips rebinding the table's column fields.
        If (Me.IsBinarySerialized(info, context) = True) Then
            ' The handlers are attached after binding so that restoring does not fire
            ' SchemaChanged.
            Me.InitVars(False)
            Dim schemaChangedHandler1 As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' XML path: the schema travels as a string stored under the key "XmlSchema".
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        ' With IncludeSchema the schema is loaded into a scratch DataSet first, so the Supplier
        ' table can be wrapped in the typed class instead of becoming a plain DataTable.
        If (Me.DetermineSchemaSerializationMode(info, context) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As DataSet = New DataSet()
            ds.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
            ' If the schema has no Supplier table, nothing is added and dtSupplier stays Nothing
            ' after InitVars.
            If (Not (ds.Tables("Supplier")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbSupplier.clsDtSupplier(ds.Tables("Supplier")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            ' Locale, case sensitivity and constraint enforcement are copied before the merge so
            ' comparisons during the merge use the serialized settings.
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' MissingSchemaAction.Add brings in any other tables or relations from the schema that
            ' the typed set does not define.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            ' Binds dtSupplier and its column fields to the table objects now in the collection.
            Me.InitVars()
        Else
            ' ExcludeSchema mode: the typed schema is assumed to exist, so the schema string is
            ' read straight into this set.
            Me.ReadXmlSchema(New XmlTextReader(New System.IO.StringReader(strSchema)))
        End If
        ' Loads the row data only after the schema is in place, since the rows need those columns.
        Me.GetSerializationData(info, context)
        ' Handlers are attached last, so none of the table adds above triggered SchemaChanged.
        Dim schemaChangedHandler As CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

#End Region


    ''' <summary>
    ''' Typed access to the Supplier table. Hidden from the property grid, while the designer
    ''' serializes its contents instead of the reference.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> Public ReadOnly Property Supplier As clsDbSupplier.clsDtSupplier

        Get
            Return Me.dtSupplier
        End Get

    End Property

    ''' <summary>
    ''' Override backed by its own field, so the mode set in InitClass or by a caller is what Clone
    ''' copies and what serialization sees.
    ''' </summary>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> Public Overrides Property SchemaSerializationMode As System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property
    ''' <summary>
    ''' Shadowed only to hide the collection from designer serialization; it returns the same base
    ''' collection.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows ReadOnly Property Tables As DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Shadows ReadOnly Property Relations As DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    ''' <summary>
    ''' Called by the base DataSet to rebuild the typed schema. It repeats the constructor's setup
    ''' but without attaching the schema-change handlers.
    ''' </summary>
    <DebuggerStepThrough()> Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub


    ''' <summary>
    ''' The base clone creates a new clsDsSupplier with copied tables. Its cached fields still point
    ''' at objects that are not in its collection until InitVars runs.
    ''' </summary>
    <DebuggerStepThrough()> Public Overrides Function Clone() As DataSet
        Dim cln As clsDsSupplier = CType(MyBase.Clone, clsDsSupplier)
        ' Without this, cln.Supplier and the row properties would refer to columns of a different
        ' table.
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function


    ''' <summary>
    ''' Returning False stops the designer from writing out the Tables collection, since InitClass
    ''' recreates it.
    ''' </summary>
    <DebuggerStepThrough()> Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function


    <DebuggerStepThrough()> Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Reads typed-DataSet XML. With an inline schema the content is staged in a scratch DataSet
    ''' and wrapped, as in the deserialization constructor.
    ''' </summary>
    <DebuggerStepThrough()> Protected Overrides Sub ReadXmlSerializable(ByVal reader As XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset clears existing tables and relations so the wrapped Supplier table can be
            ' added without a name clash.
            Me.Reset()
            Dim ds As DataSet = New DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("Supplier")) Is Nothing) Then
                MyBase.Tables.Add(New clsDbSupplier.clsDtSupplier(ds.Tables("Supplier")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Merging copies the rows from the scratch set into the newly added typed table.
            Me.Merge(ds, False, System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' Without an inline schema the existing typed tables receive the XML directly;
            ' InitVars then refreshes the cached references.
            Me.ReadXml(reader)
            Me.InitVars()
        End If

    End Sub


    ''' <summary>
    ''' Produces this set's schema as an XmlSchema object by writing it to memory and parsing it
    ''' back.
    ''' </summary>
    <DebuggerStepThrough()> Protected Overrides Function GetSchemaSerializable() As XmlSchema
        Dim stream As System.IO.MemoryStream = New System.IO.MemoryStream()
        Me.WriteXmlSchema(New XmlTextWriter(stream, Nothing))
        ' Rewinds the stream, or XmlSchema.Read would start at the end and find nothing.
        stream.Position = 0
        Return XmlSchema.Read(New XmlTextReader(stream), Nothing)
    End Function


    ''' <summary>
    ''' Rebinds both the dataset's table field and the table's column fields.
    ''' </summary>
    <DebuggerStepThrough()> Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub
    ''' <summary>
    ''' initTable controls whether the table's column fields are refreshed too; the binary
    ''' deserialization path passes False.
    ''' </summary>
    <DebuggerStepThrough()> Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' Looks the table up by name, so the field becomes Nothing if no Supplier table is
        ' present.
        Me.dtSupplier = CType(MyBase.Tables("Supplier"), clsDbSupplier.clsDtSupplier)
        If (initTable = True) Then
            ' Guards against a missing table so a removed Supplier table does not cause a null
            ' dereference.
            If (Not (Me.dtSupplier) Is Nothing) Then
                Me.dtSupplier.InitVars()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fixes the dataset's name, prefix, namespace and constraint setting, and adds a fresh
    ''' Supplier table. Both constructors and InitializeDerivedDataSet rely on this.
    ''' </summary>
    <DebuggerStepThrough()> Private Sub InitClass()
        Me.DataSetName = "Supplier"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/Supplier.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        ' The parameterless table constructor is used here, while the deserialization paths wrap a
        ' table read from a schema instead.
        Me.dtSupplier = New clsDbSupplier.clsDtSupplier()
        MyBase.Tables.Add(Me.dtSupplier)
    End Sub


    ''' <summary>
    ''' Keeps the designer from serializing the Supplier property on its own, as it is rebuilt by
    ''' InitClass.
    ''' </summary>
    <DebuggerStepThrough()> Private Function ShouldSerializeSupplier() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Only removals matter: after a table or relation is removed, InitVars clears or re-points
    ''' dtSupplier so it never refers to a table outside the collection.
    ''' </summary>
    <DebuggerStepThrough()> Private Sub SchemaChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
        If (e.Action = CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub


    ''' <summary>
    ''' Schema hook for XML serialization. It returns a complex type that allows any element from
    ''' this set's namespace and registers the full schema in xs only if an identical one is not
    ''' already there.
    ''' </summary>
    <DebuggerStepThrough()> Public Shared Function GetTypedDataSetSchema(ByVal xs As XmlSchemaSet) As XmlSchemaComplexType
        Dim ds As clsDsSupplier = New clsDsSupplier()
        Dim type As XmlSchemaComplexType = New XmlSchemaComplexType()
        Dim sequence As XmlSchemaSequence = New XmlSchemaSequence()
        ' The xs:any wildcard limited to the dataset namespace lets the serializer accept the
        ' dataset's own elements under this type.
        Dim any As XmlSchemaAny = New XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As XmlSchema = ds.GetSchemaSerializable
        ' Only schemas with the same target namespace can clash, so only those are compared.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Dim s2 As System.IO.MemoryStream = New System.IO.MemoryStream()
            Try
                Dim schema As XmlSchema = Nothing
                ' The new schema is serialized once into s1; each existing candidate is written
                ' into s2, which is cleared with SetLength(0) before every write.
                dsSchema.Write(s1)
                Dim schemas As System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext()
                    schema = CType(schemas.Current, XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Lengths are compared first as a cheap filter; only equal-length schemas get
                    ' the byte-by-byte check.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        ' Advances both streams in step while bytes match. Checking Position first
                        ' stops the loop at the end of s1 without an extra read.
                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))


                        Loop
                        ' s1 at its end means every byte matched. Example: two 500-byte schemas
                        ' that differ at byte 120 leave Position at 120, so the next candidate is
                        ' tried.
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
        ' No identical schema was found, so this one is added. A schema that differs but shares
        ' the namespace is still added alongside it.
        xs.Add(dsSchema)
        Return type
    End Function


    ''' <summary>
    ''' Handler signature at dataset level, taking the same typed event arguments as the table's
    ''' delegate.
    ''' </summary>
    Public Delegate Sub SupplierRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbSupplier.clsDtSupplierRowChangeEventArgs)

End Class
