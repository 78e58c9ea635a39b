Option Strict Off
Option Explicit On

Imports System


Partial Public NotInheritable Class clsDbAccess
    
    Partial Public Class clsDtAccess
        Inherits Global.System.Data.TypedTableBase(Of clsDrAccess)
        
        Private m_dcfldAccessID As Global.System.Data.DataColumn
        
        Private m_dcfldAccessDescription As Global.System.Data.DataColumn
        
        Private m_dcfldAccessActive As Global.System.Data.DataColumn
        
        Public Event AccessRowChanging As AccessRowChangeEventHandler
        
        Public Event AccessRowChanged As AccessRowChangeEventHandler
        
        Public Event AccessRowDeleting As AccessRowChangeEventHandler
        
        Public Event AccessRowDeleted As AccessRowChangeEventHandler
        
        Public Overloads Sub AddAccessRow(ByVal row As clsDrAccess)
            Me.Rows.Add(row)
        End Sub
        
        Public Overloads Function AddAccessRow(ByVal fldAccessID As Long, ByVal fldAccessDescription As String, ByVal fldAccessActive As Boolean) As clsDrAccess
            Dim rowclsDrAccess As clsDrAccess = CType(Me.NewRow,clsDrAccess)
            Dim columnValuesArray() As Object = New Object() {fldAccessID, fldAccessDescription, fldAccessActive}
            rowclsDrAccess.ItemArray = columnValuesArray
            Me.Rows.Add(rowclsDrAccess)
            Return rowclsDrAccess
        End Function
        
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As clsDtAccess = CType(MyBase.Clone,clsDtAccess)
            cln.InitVars
            Return cln
        End Function
        
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New clsDtAccess()
        End Function
        
        Friend Sub InitVars()
            Me.m_dcfldAccessID = MyBase.Columns(clsDbAccess.FieldNamefldAccessID)
            Me.m_dcfldAccessDescription = MyBase.Columns(clsDbAccess.FieldNamefldAccessDescription)
            Me.m_dcfldAccessActive = MyBase.Columns(clsDbAccess.FieldNamefldAccessActive)
        End Sub
        
        Private Sub InitClass()
            Me.m_dcfldAccessID = New Global.System.Data.DataColumn(clsDbAccess.FieldNamefldAccessID, GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldAccessID.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldAccessID)
            Me.m_dcfldAccessDescription = New Global.System.Data.DataColumn(clsDbAccess.FieldNamefldAccessDescription, GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldAccessDescription.AllowDBNull = false
            MyBase.Columns.Add(Me.m_dcfldAccessDescription)
            Me.m_dcfldAccessActive = New Global.System.Data.DataColumn(clsDbAccess.FieldNamefldAccessActive, GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            Me.m_dcfldAccessActive.AllowDBNull = true
            MyBase.Columns.Add(Me.m_dcfldAccessActive)
        End Sub
        
        Public Function NewAccessRow() As clsDrAccess
            Return CType(Me.NewRow,clsDrAccess)
        End Function
        
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New clsDrAccess(builder)
        End Function
        
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(clsDrAccess)
        End Function
        
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.AccessRowChangedEvent) Is Nothing) Then
                RaiseEvent AccessRowChanged(Me, New clsDtAccessRowChangeEventArgs(CType(e.Row,clsDrAccess), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.AccessRowChangingEvent) Is Nothing) Then
                RaiseEvent AccessRowChanging(Me, New clsDtAccessRowChangeEventArgs(CType(e.Row,clsDrAccess), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.AccessRowDeletedEvent) Is Nothing) Then
                RaiseEvent AccessRowDeleted(Me, New clsDtAccessRowChangeEventArgs(CType(e.Row,clsDrAccess), e.Action))
            End If
        End Sub
        
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.AccessRowDeletingEvent) Is Nothing) Then
                RaiseEvent AccessRowDeleting(Me, New clsDtAccessRowChangeEventArgs(CType(e.Row,clsDrAccess), e.Action))
            End If
        End Sub
        
        Public Sub RemoveAccessRow(ByVal row As clsDrAccess)
            Me.Rows.Remove(row)
        End Sub
        
        Public Delegate Sub AccessRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDtAccessRowChangeEventArgs)
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class clsDrAccess
        Inherits Global.System.Data.DataRow
        
        Private m_dtAccess As clsDtAccess
        
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtAccess = CType(Me.Table,clsDtAccess)
        End Sub
        
        Public Property fldAccessID() As Long
            Get
                Return CType(Me(Me.m_dtAccess.fldAccessIDColumn),Long)
            End Get
            Set
                Me(Me.m_dtAccess.fldAccessIDColumn) = value
            End Set
        End Property
        
        Public Property fldAccessDescription() As String
            Get
                Return CType(Me(Me.m_dtAccess.fldAccessDescriptionColumn),String)
            End Get
            Set
                Me(Me.m_dtAccess.fldAccessDescriptionColumn) = value
            End Set
        End Property
        
        Public Property fldAccessActive() As Boolean
            Get
                Try 
                    Return CType(Me(Me.m_dtAccess.fldAccessActiveColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldAccessActive' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtAccess.fldAccessActiveColumn) = value
            End Set
        End Property
        
        Public Function IsfldAccessActiveNull() As Boolean
            Return Me.IsNull(Me.m_dtAccess.fldAccessActiveColumn)
        End Function
        
        Public Sub SetfldAccessActiveNull()
            Me(Me.m_dtAccess.fldAccessActiveColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class clsDtAccessRowChangeEventArgs
        Inherits Global.System.EventArgs
        
        Private eventRow As clsDrAccess
        
        Private eventAction As Global.System.Data.DataRowAction
        
        Public Sub New(ByVal row As clsDrAccess, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As clsDrAccess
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
