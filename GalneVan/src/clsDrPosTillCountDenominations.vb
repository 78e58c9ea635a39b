' Defines the typed row for the denomination table, where each property reads or writes one cell
' through the column objects held by its owning clsDtPosTillCountDenominations.
Option Strict On
Option Explicit On


Partial Public NotInheritable Class clsDbPosTillCountDenominations
	Public Class clsDrPosTillCountDenominations
		Inherits DataRow


		Private m_dtPosTillCountDenominations As clsDtPosTillCountDenominations

		Friend Sub New(ByVal rb As DataRowBuilder)

			MyBase.New(rb)

			' The owning table is cached once at construction. Rows are created through that
			' table's NewRowFromBuilder, so the cast holds.
			Me.m_dtPosTillCountDenominations = DirectCast(Me.Table, clsDtPosTillCountDenominations)

		End Sub

		Public Property DenominationID() As Integer
			Get
				' The columns have no default value, so reading a property of a new row before it
				' is set finds DBNull and the conversion throws InvalidCastException.
				Return CInt(Me(Me.m_dtPosTillCountDenominations.DenominationIDColumn))
			End Get
			Set(ByVal value As Integer)
				Me(Me.m_dtPosTillCountDenominations.DenominationIDColumn) = value
			End Set
		End Property

		Public Property Name() As String
			Get
				Return CStr(Me(Me.m_dtPosTillCountDenominations.NameColumn))
			End Get
			Set(ByVal value As String)
				Me(Me.m_dtPosTillCountDenominations.NameColumn) = value
			End Set
		End Property

		Public Property Value() As Decimal
			Get
				Return CDec(Me(Me.m_dtPosTillCountDenominations.ValueColumn))
			End Get
			Set(ByVal value As Decimal)
				Me(Me.m_dtPosTillCountDenominations.ValueColumn) = value
			End Set
		End Property

		Public Property SortIndex() As Integer
			Get
				Return CInt(Me(Me.m_dtPosTillCountDenominations.SortIndexColumn))
			End Get
			Set(ByVal value As Integer)
				Me(Me.m_dtPosTillCountDenominations.SortIndexColumn) = value
			End Set
		End Property

	End Class

End Class
