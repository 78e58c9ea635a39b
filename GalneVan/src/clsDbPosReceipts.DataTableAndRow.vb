' Defines a typed table and row for receipt entries, each holding a name, an integer sort order
' and an XSLT text, all three required. The table adds its columns in InitClass, and InitVars
' later points the column fields at existing columns, which is what keeps a clone usable. Because
' NewRowFromBuilder is overridden, NewRow and the Add helpers yield clsDrPosReceipts rows. Each
' row caches its owning table to reach the column objects. Base row notifications are passed on as
' typed events carrying clsDtPosReceiptsRowChangeEventArgs.
Imports System.ComponentModel

Partial Public NotInheritable Class clsDbPosReceipts
  Partial Public Class clsDtPosReceipts
    Inherits TypedTableBase(Of clsDrPosReceipts)

    ''' <summary>
    ''' Typed counterparts of the DataTable row events, raised from the On overrides below after the
    ''' base handlers run.
    ''' </summary>
    Public Event PosReceiptsRowChanged As PosReceiptsRowChangeEventHandler
    Public Event PosReceiptsRowDeleting As PosReceiptsRowChangeEventHandler
    Public Event PosReceiptsRowDeleted As PosReceiptsRowChangeEventHandler

    Public Overloads Sub AddPosReceiptsRow(ByVal row As clsDrPosReceipts)
      Me.Rows.Add(row)
    End Sub

    Public Overloads Function AddPosReceiptsRow(ByVal ReceiptName As String, ByVal ReceiptSortOrder As Integer, ByVal ReceiptXslt As String) As clsDrPosReceipts
      Dim rowclsDrPosReceipts As clsDrPosReceipts = CType(Me.NewRow, clsDrPosReceipts)
      ' The array order must match the column order set up in InitClass (name, sort order, XSLT);
      ' swapping two entries would put a value in the wrong column or fail the Integer conversion.
      Dim columnValuesArray() As Object = New Object() {ReceiptName, ReceiptSortOrder, ReceiptXslt}
      rowclsDrPosReceipts.ItemArray = columnValuesArray
      Me.Rows.Add(rowclsDrPosReceipts)
      Return rowclsDrPosReceipts
    End Function

    ''' <summary>
    ''' MyBase.Clone builds the copy through CreateInstance and copies the schema, but the cached
    ''' column fields must then be re-read so they refer to the clone's own columns.
    ''' </summary>
    Public Overrides Function Clone() As DataTable
      Dim cln As clsDtPosReceipts = CType(MyBase.Clone, clsDtPosReceipts)
      cln.InitVars()
      Return cln
    End Function

    Protected Overrides Function CreateInstance() As DataTable
      Return New clsDtPosReceipts()
    End Function

    ''' <summary>
    ''' Looks columns up by name, so it relies on InitClass or a copied schema having already added
    ''' them.
    ''' </summary>
    Friend Sub InitVars()
      Me.m_dcReceiptName = MyBase.Columns(clsDbPosReceipts.FieldNameReceiptName)
      Me.m_dcReceiptSortOrder = MyBase.Columns(clsDbPosReceipts.FieldNameReceiptSortOrder)
      Me.m_dcReceiptXslt = MyBase.Columns(clsDbPosReceipts.FieldNameReceiptXslt)
    End Sub

    Private Sub InitClass()
      ' With AllowDBNull off on every column, adding a row that leaves any of the three values
      ' unset is rejected by the table.
      Me.m_dcReceiptName = New DataColumn(clsDbPosReceipts.FieldNameReceiptName, GetType(String), Nothing, System.Data.MappingType.Element)
      Me.m_dcReceiptName.AllowDBNull = False
      MyBase.Columns.Add(Me.m_dcReceiptName)
      Me.m_dcReceiptSortOrder = New DataColumn(clsDbPosReceipts.FieldNameReceiptSortOrder, GetType(Integer), Nothing, System.Data.MappingType.Element)
      Me.m_dcReceiptSortOrder.AllowDBNull = False
      MyBase.Columns.Add(Me.m_dcReceiptSortOrder)
      Me.m_dcReceiptXslt = New DataColumn(clsDbPosReceipts.FieldNameReceiptXslt, GetType(String), Nothing, System.Data.MappingType.Element)
      Me.m_dcReceiptXslt.AllowDBNull = False
      MyBase.Columns.Add(Me.m_dcReceiptXslt)
    End Sub

    Public Function NewPosReceiptsRow() As clsDrPosReceipts
      Return CType(Me.NewRow, clsDrPosReceipts)
    End Function

    ''' <summary>
    ''' DataTable.NewRow goes through this override, which is why the casts in NewPosReceiptsRow and
    ''' AddPosReceiptsRow succeed.
    ''' </summary>
    Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
      Return New clsDrPosReceipts(builder)
    End Function

    Protected Overrides Function GetRowType() As System.Type
      Return GetType(clsDrPosReceipts)
    End Function

    Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
      ' The base call comes first, so plain RowChanged handlers run before typed ones.
      MyBase.OnRowChanged(e)
      ' Checking the event's backing field skips building event args when no handler is attached.
      If (Not (Me.PosReceiptsRowChangedEvent) Is Nothing) Then
        RaiseEvent PosReceiptsRowChanged(Me, New clsDtPosReceiptsRowChangeEventArgs(CType(e.Row, clsDrPosReceipts), e.Action))
      End If
    End Sub

    Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
      MyBase.OnRowChanging(e)
      If (Not (Me.PosReceiptsRowChangingEvent) Is Nothing) Then
        RaiseEvent PosReceiptsRowChanging(Me, New clsDtPosReceiptsRowChangeEventArgs(CType(e.Row, clsDrPosReceipts), e.Action))
      End If
    End Sub

    Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
      MyBase.OnRowDeleted(e)
      If (Not (Me.PosReceiptsRowDeletedEvent) Is Nothing) Then
        RaiseEvent PosReceiptsRowDeleted(Me, New clsDtPosReceiptsRowChangeEventArgs(CType(e.Row, clsDrPosReceipts), e.Action))
      End If
    End Sub

    Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
      MyBase.OnRowDeleting(e)
      If (Not (Me.PosReceiptsRowDeletingEvent) Is Nothing) Then
        RaiseEvent PosReceiptsRowDeleting(Me, New clsDtPosReceiptsRowChangeEventArgs(CType(e.Row, clsDrPosReceipts), e.Action))
      End If
    End Sub

    Public Sub RemovePosReceiptsRow(ByVal row As clsDrPosReceipts)
      ' DataRowCollection.Remove takes the row out of the table entirely rather than marking it
      ' deleted.
      Me.Rows.Remove(row)
    End Sub

    Public Delegate Sub PosReceiptsRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosReceiptsRowChangeEventArgs)

  End Class

  Public Class clsDrPosReceipts
    Inherits DataRow

    Private m_dtPosReceipts As clsDtPosReceipts

    Friend Sub New(ByVal rb As DataRowBuilder)
      MyBase.New(rb)
      ' The builder ties the row to the table that created it, so this cast gives the row its
      ' column references for the property accessors.
      Me.m_dtPosReceipts = CType(Me.Table, clsDtPosReceipts)
    End Sub

    Public Property ReceiptName() As String
      Get
        ' The column disallows DBNull, so for a row already in the table the cast receives a
        ' String.
        Return CType(Me(Me.m_dtPosReceipts.ReceiptNameColumn), String)
      End Get
      Set(ByVal value As String)
        Me(Me.m_dtPosReceipts.ReceiptNameColumn) = value
      End Set
    End Property

    Public Property ReceiptSortOrder() As Integer
      Get
        Return CType(Me(Me.m_dtPosReceipts.ReceiptSortOrderColumn), Integer)
      End Get
      Set(ByVal value As Integer)
        Me(Me.m_dtPosReceipts.ReceiptSortOrderColumn) = value
      End Set
    End Property

    Public Property ReceiptXslt() As String
      Get
        Return CType(Me(Me.m_dtPosReceipts.ReceiptXsltColumn), String)
      End Get
      Set(ByVal value As String)
        Me(Me.m_dtPosReceipts.ReceiptXsltColumn) = value
      End Set
    End Property

  End Class

  Public Class clsDtPosReceiptsRowChangeEventArgs
    Inherits EventArgs

    Private eventRow As clsDrPosReceipts
    Private eventAction As DataRowAction

    ''' <summary>
    ''' Captures the typed row and the action from the base event so handlers need no cast of their
    ''' own.
    ''' </summary>
    Public Sub New(ByVal row As clsDrPosReceipts, ByVal action As DataRowAction)
      MyBase.New()
      Me.eventRow = row
      Me.eventAction = action
    End Sub

    Public ReadOnly Property Row() As clsDrPosReceipts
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
