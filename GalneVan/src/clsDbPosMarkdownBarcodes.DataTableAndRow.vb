' Holds the typed table, typed row and row-change event arguments for a four-column
' markdown-barcode table (ID, Barcode, Amount, Enabled) nested in clsDbPosMarkdownBarcodes. The
' table creates its columns once in InitClass, or re-finds them by name in InitVars, and keeps
' them in fields. Each typed row reads and writes through those cached columns of its owning
' table. Row creation is routed through NewRowFromBuilder, so rows made by the table are
' clsDrPosMarkdownBarcodes. The base row-change callbacks are re-raised as typed events that carry
' that row and its action.
Option Strict Off
Option Explicit On

Partial Public NotInheritable Class clsDbPosMarkdownBarcodes


    Partial Public Class clsDtPosMarkdownBarcodes
        Inherits Global.System.Data.TypedTableBase(Of clsDrPosMarkdownBarcodes)

        Public Event PosMarkdownBarcodesRowDeleted As PosMarkdownBarcodesRowChangeEventHandler

        ''' <summary>
        ''' The row must have been made by this table, through NewRow or NewPosMarkdownBarcodesRow;
        ''' DataTable rejects a row that belongs to another table.
        ''' </summary>
        Public Overloads Sub AddPosMarkdownBarcodesRow(ByVal row As clsDrPosMarkdownBarcodes)
            Me.Rows.Add(row)
        End Sub

        ''' <summary>
        ''' Rows.Add is the step that checks the non-null columns and raises the Changing and
        ''' Changed events; before it the row is detached.
        ''' </summary>
        Public Overloads Function AddPosMarkdownBarcodesRow(ByVal ID As Integer, ByVal Barcode As String, ByVal Amount As Decimal, ByVal Enabled As Boolean) As clsDrPosMarkdownBarcodes
            Dim rowclsDrPosMarkdownBarcodes As clsDrPosMarkdownBarcodes = CType(Me.NewRow, clsDrPosMarkdownBarcodes)
            ' Values are assigned by position through ItemArray, so this order must match the
            ' column order created in InitClass: ID, Barcode, Amount, Enabled.
            Dim columnValuesArray() As Object = New Object() {ID, Barcode, Amount, Enabled}
            rowclsDrPosMarkdownBarcodes.ItemArray = columnValuesArray
            Me.Rows.Add(rowclsDrPosMarkdownBarcodes)
            Return rowclsDrPosMarkdownBarcodes
        End Function

        ''' <summary>
        ''' MyBase.Clone builds the copy through CreateInstance, which leaves the copy's column
        ''' fields unset; InitVars rebinds them by name to the cloned columns.
        ''' </summary>
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As clsDtPosMarkdownBarcodes = CType(MyBase.Clone, clsDtPosMarkdownBarcodes)
            cln.InitVars()
            Return cln
        End Function

        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New clsDtPosMarkdownBarcodes()
        End Function

        ''' <summary>
        ''' Finds existing columns by name and does not create them. A name that is absent leaves
        ''' its field as Nothing, because the DataColumnCollection name indexer returns null when no
        ''' column matches.
        ''' </summary>
        Friend Sub InitVars()
            Me.m_dcID = MyBase.Columns(clsDbPosMarkdownBarcodes.FieldNameID)
            Me.m_dcBarcode = MyBase.Columns(clsDbPosMarkdownBarcodes.FieldNameBarcode)
            Me.m_dcAmount = MyBase.Columns(clsDbPosMarkdownBarcodes.FieldNameAmount)
            Me.m_dcEnabled = MyBase.Columns(clsDbPosMarkdownBarcodes.FieldNameEnabled)
        End Sub

        ''' <summary>
        ''' The order in which columns are added here fixes their ItemArray positions. None of the
        ''' four allows DBNull, so a row must have every value set before it can be added while
        ''' constraints are enforced.
        ''' </summary>
        Private Sub InitClass()
            Me.m_dcID = New Global.System.Data.DataColumn(clsDbPosMarkdownBarcodes.FieldNameID, GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcID.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcID)
            Me.m_dcBarcode = New Global.System.Data.DataColumn(clsDbPosMarkdownBarcodes.FieldNameBarcode, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcBarcode.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcBarcode)
            Me.m_dcAmount = New Global.System.Data.DataColumn(clsDbPosMarkdownBarcodes.FieldNameAmount, GetType(Decimal), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcAmount.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcAmount)
            Me.m_dcEnabled = New Global.System.Data.DataColumn(clsDbPosMarkdownBarcodes.FieldNameEnabled, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcEnabled.AllowDBNull = False
            MyBase.Columns.Add(Me.m_dcEnabled)
        End Sub

        ''' <summary>
        ''' Returns a detached row with this table's schema. Its columns start as DBNull, so set all
        ''' four properties before passing it to AddPosMarkdownBarcodesRow.
        ''' </summary>
        Public Function NewPosMarkdownBarcodesRow() As clsDrPosMarkdownBarcodes
            Return CType(Me.NewRow, clsDrPosMarkdownBarcodes)
        End Function

        ''' <summary>
        ''' DataTable calls this for every row it creates. That is what makes the CType casts to
        ''' clsDrPosMarkdownBarcodes in the event overrides and in Clone succeed.
        ''' </summary>
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New clsDrPosMarkdownBarcodes(builder)
        End Function

        ''' <summary>
        ''' Tells the base table which row class to use when it builds typed row arrays.
        ''' </summary>
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(clsDrPosMarkdownBarcodes)
        End Function

        ''' <summary>
        ''' The base call runs first, so untyped RowChanged subscribers are notified before the
        ''' typed event fires.
        ''' </summary>
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent PosMarkdownBarcodesRowChanged(Me, New clsDtPosMarkdownBarcodesRowChangeEventArgs(CType(e.Row, clsDrPosMarkdownBarcodes), e.Action))
        End Sub

        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent PosMarkdownBarcodesRowChanging(Me, New clsDtPosMarkdownBarcodesRowChangeEventArgs(CType(e.Row, clsDrPosMarkdownBarcodes), e.Action))
        End Sub

        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent PosMarkdownBarcodesRowDeleted(Me, New clsDtPosMarkdownBarcodesRowChangeEventArgs(CType(e.Row, clsDrPosMarkdownBarcodes), e.Action))
        End Sub

        ''' <summary>
        ''' Deleting fires before the row is marked deleted and Deleted fires after, mirroring the
        ''' Changing/Changed pair above.
        ''' </summary>
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent PosMarkdownBarcodesRowDeleting(Me, New clsDtPosMarkdownBarcodesRowChangeEventArgs(CType(e.Row, clsDrPosMarkdownBarcodes), e.Action))
        End Sub

        ''' <summary>
        ''' Rows.Remove deletes the row and detaches it at once. It is therefore not left as a
        ''' pending Deleted row for later change tracking.
        ''' </summary>
        Public Sub RemovePosMarkdownBarcodesRow(ByVal row As clsDrPosMarkdownBarcodes)
            Me.Rows.Remove(row)
        End Sub

        Public Delegate Sub PosMarkdownBarcodesRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosMarkdownBarcodesRowChangeEventArgs)
    End Class

    Public Class clsDrPosMarkdownBarcodes
        Inherits Global.System.Data.DataRow

        Private m_dtPosMarkdownBarcodes As clsDtPosMarkdownBarcodes

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' The row keeps a reference to its owning typed table, because every property below
            ' looks up its column through that table's cached column fields.
            Me.m_dtPosMarkdownBarcodes = CType(Me.Table, clsDtPosMarkdownBarcodes)
        End Sub

        Public Property ID() As Integer
            Get
                ' The cast throws InvalidCastException while the column still holds DBNull, for
                ' example on a row from NewPosMarkdownBarcodesRow that has not been filled in yet.
                ' The same applies to the other three getters.
                Return CType(Me(Me.m_dtPosMarkdownBarcodes.IDColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.m_dtPosMarkdownBarcodes.IDColumn) = value
            End Set
        End Property

        Public Property Barcode() As String
            Get
                Return CType(Me(Me.m_dtPosMarkdownBarcodes.BarcodeColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtPosMarkdownBarcodes.BarcodeColumn) = value
            End Set
        End Property

        Public Property Amount() As Decimal
            Get
                Return CType(Me(Me.m_dtPosMarkdownBarcodes.AmountColumn), Decimal)
            End Get
            Set(ByVal value As Decimal)
                Me(Me.m_dtPosMarkdownBarcodes.AmountColumn) = value
            End Set
        End Property

        Public Property Enabled() As Boolean
            Get
                Return CType(Me(Me.m_dtPosMarkdownBarcodes.EnabledColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.m_dtPosMarkdownBarcodes.EnabledColumn) = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Event arguments hold the row and action passed in at construction and expose them read-only.
    ''' </summary>
    Public Class clsDtPosMarkdownBarcodesRowChangeEventArgs
        Inherits Global.System.EventArgs

        Private eventRow As clsDrPosMarkdownBarcodes

        Private eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As clsDrPosMarkdownBarcodes, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrPosMarkdownBarcodes
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class
