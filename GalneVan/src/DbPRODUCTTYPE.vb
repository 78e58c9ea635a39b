' Wraps rows of a product-type table in typed properties and carries row-change notices as event
' arguments. Each row property reads or writes one column through the column objects held by
' m_dtPRODUCTTYPE and casts the value on the way out. Reading a DBNull from the order or sub-op
' column throws StrongTypingException, so callers should test the matching Is...Null method first.
' Set...Null writes DBNull back to that column.
Partial Public NotInheritable Class clsDbPRODUCTTYPE
#Region "Public Data Row Class"
Partial Public Class clsDrPRODUCTTYPE
    Inherits DataRow

    Public Property fldProductTypeDescription() As String
        Get
            ' This getter has no catch, so a DBNull description surfaces as an
            ' InvalidCastException from the cast rather than as a StrongTypingException.
            Return CType(Me(Me.m_dtPRODUCTTYPE.fldProductTypeDescriptionColumn), String)
        End Get
        Set(ByVal Value As String)
            Me(Me.m_dtPRODUCTTYPE.fldProductTypeDescriptionColumn) = Value
        End Set
    End Property


    Public Property fldProductTypeActive() As Boolean
        Get
            ' As with the description, a DBNull active flag throws InvalidCastException directly.
            Return CType(Me(Me.m_dtPRODUCTTYPE.fldProductTypeActiveColumn), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            Me(Me.m_dtPRODUCTTYPE.fldProductTypeActiveColumn) = Value
        End Set
    End Property

    Public Property fldProductTypeOrder() As Integer
        Get
            ' CType of DBNull to Integer fails with InvalidCastException, which is rewrapped so
            ' callers see a StrongTypingException with the original as the inner exception.
            Try
                Return CType(Me(Me.m_dtPRODUCTTYPE.fldProductTypeOrderColumn), Integer)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'fldProductTypeOrder' in table 'dtDataTable' is DBNull.", e)
            End Try
        End Get
        Set(ByVal Value As Integer)
            Me(Me.m_dtPRODUCTTYPE.fldProductTypeOrderColumn) = Value
        End Set
    End Property


    Public Function IsfldProductTypeOrderNull() As Boolean
        Return Me.IsNull(Me.m_dtPRODUCTTYPE.fldProductTypeOrderColumn)
    End Function


    Public Sub SetfldProductTypeOrderNull()
        ' An Integer argument cannot carry "no value", so this method is how the order column is
        ' cleared.
        Me(Me.m_dtPRODUCTTYPE.fldProductTypeOrderColumn) = System.Convert.DBNull
    End Sub


    Public Property fldProductTypeIsSubOp() As Boolean
        Get
            Try
                Return CType(Me(Me.m_dtPRODUCTTYPE.fldProductTypeIsSubOpColumn), Boolean)
            Catch e As InvalidCastException
                Throw New StrongTypingException("The value for column 'fldProductTypeIsSubOp' in table 'dtDataTable' is DBNull.", e)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Me(Me.m_dtPRODUCTTYPE.fldProductTypeIsSubOpColumn) = Value
        End Set
    End Property

    Public Function IsfldProductTypeIsSubOpNull() As Boolean
        Return Me.IsNull(Me.m_dtPRODUCTTYPE.fldProductTypeIsSubOpColumn)
    End Function

    Public Sub SetfldProductTypeIsSubOpNull()
        Me(Me.m_dtPRODUCTTYPE.fldProductTypeIsSubOpColumn) = System.Convert.DBNull
    End Sub
End Class

#End Region
#Region "Public Row Changed Args Class"
''' <summary>
''' Holds the typed row and its DataRowAction, such as Add, Change or Delete. Handlers can use Row
''' as a clsDrPRODUCTTYPE without casting.
''' </summary>
Public Class clsDtPRODUCTTYPERowChangeEventArgs
    Inherits EventArgs

    Private eventRow As clsDrPRODUCTTYPE
    Private eventAction As DataRowAction

    Public Sub New(ByVal row As clsDrPRODUCTTYPE, ByVal action As DataRowAction)
        MyBase.New()
        Me.eventRow = row
        Me.eventAction = action
    End Sub

    Public ReadOnly Property Row() As clsDrPRODUCTTYPE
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

#End Region
End Class
