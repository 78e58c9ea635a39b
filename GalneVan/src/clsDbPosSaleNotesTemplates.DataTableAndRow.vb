' Defines the strongly typed table and row classes for sale-note templates, where each row holds
' an integer ID and a text and neither may be null. The table either builds its two columns in
' InitClass or, after cloning, points its column fields at existing columns by name in InitVars.
' Rows are created through NewRowFromBuilder, so every row in the table is a
' clsDrPosSaleNotesTemplates. The standard DataTable row notifications are raised again as typed
' events that carry the typed row and its action.
Option Strict Off
Option Explicit On

Partial Public NotInheritable Class clsDbPosSaleNotesTemplates
	
	Partial Public Class clsDtPosSaleNotesTemplates
		Inherits TypedTableBase(Of clsDrPosSaleNotesTemplates)
		
		Public Event PosSaleNotesTemplatesRowDeleted As PosSaleNotesTemplatesRowChangeEventHandler
		
		''' <summary>
		''' MyBase.Clone copies the schema into a new instance made by CreateInstance, and InitVars
		''' then points the copy's column fields at the copy's own columns.
		''' </summary>
		Public Overrides Function Clone() As DataTable
			Dim cln As clsDtPosSaleNotesTemplates
			cln = CType(MyBase.Clone, clsDtPosSaleNotesTemplates)
			
			cln.InitVars()
			Return cln
		End Function
		
		Protected Overrides Function CreateInstance() As DataTable
			Return New clsDtPosSaleNotesTemplates()
		End Function
		
		''' <summary>
		''' Columns are found by name, so a table whose column names differ leaves a field as
		''' Nothing, and the typed row properties then fail on access.
		''' </summary>
		Friend Sub InitVars()
			m_dcSaleNotesTemplateID = MyBase.Columns(clsDbPosSaleNotesTemplates.FieldNameSaleNotesTemplateID)
			m_dcSaleNotesTemplateText = MyBase.Columns(clsDbPosSaleNotesTemplates.FieldNameSaleNotesTemplateText)
			
		End Sub
		
		''' <summary>
		''' Both columns refuse DBNull, so adding a row that leaves either the ID or the text unset
		''' throws.
		''' </summary>
		Private Sub InitClass()
			m_dcSaleNotesTemplateID = New DataColumn(FieldNameSaleNotesTemplateID, GetType(System.Int32), Nothing, System.Data.MappingType.Element)
			m_dcSaleNotesTemplateID.AllowDBNull = False
			MyBase.Columns.Add(m_dcSaleNotesTemplateID)
			m_dcSaleNotesTemplateText = New DataColumn(FieldNameSaleNotesTemplateText, GetType(System.String), Nothing, System.Data.MappingType.Element)
			m_dcSaleNotesTemplateText.AllowDBNull = False
			MyBase.Columns.Add(m_dcSaleNotesTemplateText)
		End Sub
		
		''' <summary>
		''' The row returned here is detached; it joins the table only once it is passed to
		''' AddPosSaleNotesTemplatesRow.
		''' </summary>
		Public Function NewPosSaleNotesTemplatesRow() As clsDrPosSaleNotesTemplates
			Return CType(Me.NewRow, clsDrPosSaleNotesTemplates)
		End Function
		
		''' <summary>
		''' Because every row is built here, the casts to clsDrPosSaleNotesTemplates in
		''' NewPosSaleNotesTemplatesRow and in the event overrides succeed.
		''' </summary>
		Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
			Return New clsDrPosSaleNotesTemplates(builder)
		End Function
		
		Protected Overrides Function GetRowType() As System.Type
			Return GetType(clsDrPosSaleNotesTemplates)
		End Function
		
		''' <summary>
		''' The base handler runs first, so untyped RowChanged listeners hear of the change before
		''' typed ones, and the typed event args are only built when a typed handler is attached.
		''' </summary>
		Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			If (Not (PosSaleNotesTemplatesRowChangedEvent) Is Nothing) Then
				RaiseEvent PosSaleNotesTemplatesRowChanged(Me, New clsDtPosSaleNotesTemplatesRowChangeEventArgs(CType(e.Row, clsDrPosSaleNotesTemplates), e.Action))
			End If
		End Sub
		
		Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If (Not (PosSaleNotesTemplatesRowChangingEvent) Is Nothing) Then
				RaiseEvent PosSaleNotesTemplatesRowChanging(Me, New clsDtPosSaleNotesTemplatesRowChangeEventArgs(CType(e.Row, clsDrPosSaleNotesTemplates), e.Action))
			End If
		End Sub
		
		Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If (Not (PosSaleNotesTemplatesRowDeletedEvent) Is Nothing) Then
				RaiseEvent PosSaleNotesTemplatesRowDeleted(Me, New clsDtPosSaleNotesTemplatesRowChangeEventArgs(CType(e.Row, clsDrPosSaleNotesTemplates), e.Action))
			End If
		End Sub
		
		Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If (Not (PosSaleNotesTemplatesRowDeletingEvent) Is Nothing) Then
				RaiseEvent PosSaleNotesTemplatesRowDeleting(Me, New clsDtPosSaleNotesTemplatesRowChangeEventArgs(CType(e.Row, clsDrPosSaleNotesTemplates), e.Action))
			End If
		End Sub
		
		Public Sub RemovePosSaleNotesTemplatesRow(ByVal row As clsDrPosSaleNotesTemplates)
			Me.Rows.Remove(row)
		End Sub
		
		Public Overloads Sub AddPosSaleNotesTemplatesRow(ByVal row As clsDrPosSaleNotesTemplates)
			Me.Rows.Add(row)
		End Sub
		
		''' <summary>
		''' ItemArray is filled in column order, ID then text, as InitClass added them; for example
		''' (5, "Thanks") gives SaleNotesTemplateID 5 and text "Thanks" before the row is added.
		''' </summary>
		Public Overloads Function AddPosSaleNotesTemplatesRow(ByVal SaleNotesTemplateID As Integer, ByVal SaleNotesTemplateText As String) As clsDrPosSaleNotesTemplates
			Dim rowclsDrPosSaleNotesTemplates As clsDrPosSaleNotesTemplates
			rowclsDrPosSaleNotesTemplates = CType(Me.NewRow, clsDrPosSaleNotesTemplates)
			Dim columnValuesArray() As Object = New Object() {SaleNotesTemplateID, SaleNotesTemplateText}
			rowclsDrPosSaleNotesTemplates.ItemArray = columnValuesArray
			Me.Rows.Add(rowclsDrPosSaleNotesTemplates)
			Return rowclsDrPosSaleNotesTemplates
		End Function
		
		Public Delegate Sub PosSaleNotesTemplatesRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtPosSaleNotesTemplatesRowChangeEventArgs)
		
	End Class
	
	Public Class clsDrPosSaleNotesTemplates
		Inherits DataRow
		
		Private m_dtPosSaleNotesTemplates As clsDtPosSaleNotesTemplates
		
		''' <summary>
		''' The owning table is cached so the property accessors can index cells by that table's
		''' column objects.
		''' </summary>
		Friend Sub New(ByVal rb As DataRowBuilder)
			MyBase.New(rb)
			m_dtPosSaleNotesTemplates = CType(Me.Table, clsDtPosSaleNotesTemplates)
		End Sub
		
		Public Property SaleNotesTemplateID() As Integer
			Get
				' A new row whose ID was never set holds DBNull in this cell, so CInt throws when
				' it is read before assignment.
				Return (CInt(Me(m_dtPosSaleNotesTemplates.SaleNotesTemplateIDColumn)))
			End Get
			Set
				Me(m_dtPosSaleNotesTemplates.SaleNotesTemplateIDColumn) = value
			End Set
		End Property
		
		Public Property SaleNotesTemplateText() As String
			Get
				Return (CStr(Me(m_dtPosSaleNotesTemplates.SaleNotesTemplateTextColumn)))
			End Get
			Set
				Me(m_dtPosSaleNotesTemplates.SaleNotesTemplateTextColumn) = value
			End Set
		End Property
		
	End Class
	
	''' <summary>
	''' Carries the typed row and the DataRowAction from the underlying DataRowChangeEventArgs, and
	''' neither can be changed after construction.
	''' </summary>
	Public Class clsDtPosSaleNotesTemplatesRowChangeEventArgs
		Inherits EventArgs
		
		Private eventRow As clsDrPosSaleNotesTemplates
		Private eventAction As DataRowAction
		
		Public Sub New(ByVal row As clsDrPosSaleNotesTemplates, ByVal action As DataRowAction)
			MyBase.New()
			Me.eventRow = row
			Me.eventAction = action
		End Sub
		
		Public ReadOnly Property Row() As clsDrPosSaleNotesTemplates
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
