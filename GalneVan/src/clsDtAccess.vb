' Declares clsDtAccess, a typed DataTable of clsDrAccess rows nested in clsDbAccess. It exposes
' the three column objects, a row count and an indexer that casts each row to clsDrAccess. The
' parameterless constructor names the table "Access" so that it matches the table name the Fill
' methods use.
Partial Public NotInheritable Class clsDbAccess

#Region "Partials"

  Partial Public Class clsDtAccess
		Inherits TypedTableBase(Of clsDrAccess)

		Public Sub New()
			MyBase.New()
			Me.TableName = "Access"
			Me.BeginInit()
			Me.InitClass()
			Me.EndInit()
		End Sub

		''' <summary>
		''' Copies settings from an existing table, taking CaseSensitive, Locale and Namespace only
		''' where they differ from table.DataSet, so the table must belong to a DataSet.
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

		Protected Sub New( _
					ByVal info As System.Runtime.Serialization.SerializationInfo, _
					ByVal context As System.Runtime.Serialization.StreamingContext _
				)
			MyBase.New(info, context)
			Me.InitVars()
		End Sub

    Public ReadOnly Property fldAccessIDColumn() As DataColumn
      Get
        Return Me.m_dcfldAccessID
      End Get
    End Property

    Public ReadOnly Property fldAccessDescriptionColumn() As DataColumn
      Get
        Return Me.m_dcfldAccessDescription
      End Get
    End Property

    Public ReadOnly Property fldAccessActiveColumn() As DataColumn
      Get
        Return Me.m_dcfldAccessActive
      End Get
    End Property

		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrAccess
      Get
        Return CType(Me.Rows(index), clsDrAccess)
      End Get
    End Property

  End Class

#End Region

End Class
