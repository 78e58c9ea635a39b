' Strongly typed DataTable for PosLoyaltyCards rows, nested in clsDbPosLoyaltyCards, whose Lookup
' functions filter and return it. The parameterless constructor names the table PosLoyaltyCards,
' the same name the Fill methods load into, and calls InitClass between BeginInit and EndInit. The
' serialization constructor instead lets the base class restore the table and then calls InitVars.
Option Explicit On
Option Strict On

Partial Public NotInheritable Class clsDbPosLoyaltyCards

	Partial Public Class clsDtPosLoyaltyCards
		Inherits TypedTableBase(Of clsDrPosLoyaltyCards)

#Region "Datacolumn variables"
		Private m_dcCardID As DataColumn
		Private m_dcCardNumber As DataColumn
		Private m_dcCardActive As DataColumn
		Private m_dcCardBalance As DataColumn
		Private m_dcCardCreatedDate As DataColumn
		Private m_dcCardIssuedDate As DataColumn
		Private m_dcCustomerID As DataColumn
		Private m_dcNotes As DataColumn
#End Region

#Region "Construct/Destruct"
		Public Sub New()
			MyBase.New()
			Me.TableName = "PosLoyaltyCards"
			Me.BeginInit()
			InitClass()
			Me.EndInit()
		End Sub

		''' <summary>
		''' Copies settings from another table. CaseSensitive, Locale and Namespace are copied only
		''' where the source differs from its own DataSet, so otherwise this table takes them from
		''' whatever DataSet it joins. table must belong to a DataSet, because table.DataSet is
		''' read.
		''' </summary>
		Friend Sub New(ByVal table As DataTable)
			MyBase.New()
			Me.TableName = table.TableName
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
				Me.CaseSensitive = table.CaseSensitive
			End If
			If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
				Me.Locale = table.Locale
			End If
			If (table.Namespace <> table.DataSet.Namespace) Then
				Me.Namespace = table.Namespace
			End If
			Me.Prefix = table.Prefix
			Me.MinimumCapacity = table.MinimumCapacity
		End Sub

		Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			InitVars()
		End Sub
#End Region

#Region "Columns"
		Public ReadOnly Property CardIDColumn() As DataColumn
			Get
				Return m_dcCardID
			End Get
		End Property
		Public ReadOnly Property CardNumberColumn() As DataColumn
			Get
				Return m_dcCardNumber
			End Get
		End Property
		Public ReadOnly Property CardActiveColumn() As DataColumn
			Get
				Return m_dcCardActive
			End Get
		End Property
		Public ReadOnly Property CardBalanceColumn() As DataColumn
			Get
				Return m_dcCardBalance
			End Get
		End Property
		Public ReadOnly Property CardCreatedDateColumn() As DataColumn
			Get
				Return m_dcCardCreatedDate
			End Get
		End Property
		Public ReadOnly Property CardIssuedDateColumn() As DataColumn
			Get
				Return m_dcCardIssuedDate
			End Get
		End Property
		Public ReadOnly Property CustomerIDColumn() As DataColumn
			Get
				Return m_dcCustomerID
			End Get
		End Property
		Public ReadOnly Property NotesColumn() As DataColumn
			Get
				Return m_dcNotes
			End Get
		End Property
#End Region

#Region "Count and Row indexed property"
		Public ReadOnly Property Count() As Integer
			Get
				Return Rows.Count
			End Get
		End Property

		''' <summary>
		''' Casts the row at index to the typed row class. An index outside 0 to Count - 1 throws.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrPosLoyaltyCards
			Get
				Return DirectCast(Rows(index), clsDrPosLoyaltyCards)
			End Get
		End Property

#End Region

		Public Event PosLoyaltyCardsRowChanging As PosLoyaltyCardsRowChangeEventHandler
		Public Event PosLoyaltyCardsRowChanged As PosLoyaltyCardsRowChangeEventHandler
		Public Event PosLoyaltyCardsRowDeleting As PosLoyaltyCardsRowChangeEventHandler
		Public Event PosLoyaltyCardsRowDeleted As PosLoyaltyCardsRowChangeEventHandler
	End Class
End Class
