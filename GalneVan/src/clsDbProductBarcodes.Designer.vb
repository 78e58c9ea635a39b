Option Strict Off
Option Explicit On

Partial Public NotInheritable Class clsDbProductBarcodes

    Partial Public Class clsDtProductBarcodes
        Inherits Global.System.Data.TypedTableBase(Of clsDrProductBarcodes)

        Public Event ProductBarcodesRowDeleting As ProductBarcodesRowChangeEventHandler

        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.ProductBarcodesRowDeletingEvent) Is Nothing) Then
                RaiseEvent ProductBarcodesRowDeleting(Me, New clsDtProductBarcodesRowChangeEventArgs(CType(e.Row, clsDrProductBarcodes), e.Action))
            End If
        End Sub

        Public Sub RemoveProductBarcodesRow(ByVal row As clsDrProductBarcodes)
            Me.Rows.Remove(row)
        End Sub

        Public Delegate Sub ProductBarcodesRowChangeEventHandler(ByVal sender As Object, ByVal e As clsDbProductBarcodes.clsDtProductBarcodesRowChangeEventArgs)

    End Class

    Public Class clsDrProductBarcodes
        Inherits Global.System.Data.DataRow

        Private m_dtProductBarcodes As clsDtProductBarcodes

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtProductBarcodes = CType(Me.Table, clsDtProductBarcodes)
        End Sub

        Property fldProductCode() As String
            Get
                Return CType(Me(Me.m_dtProductBarcodes.fldProductCodeColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProductBarcodes.fldProductCodeColumn) = value
            End Set
        End Property

        Property fldProductAltBarcodes() As Long
            Get
                Return CType(Me(Me.m_dtProductBarcodes.fldProductAltBarcodesColumn), Long)
            End Get
            Set(ByVal value As Long)
                Me(Me.m_dtProductBarcodes.fldProductAltBarcodesColumn) = value
            End Set
        End Property

        Property fldProductAltSupplier() As String
            Get
                Return CType(Me(Me.m_dtProductBarcodes.fldProductAltSupplierColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProductBarcodes.fldProductAltSupplierColumn) = value
            End Set
        End Property

        Property fldProductAltSupplierCode() As String
            Get
                Try 
                    Return CType(Me(Me.m_dtProductBarcodes.fldProductAltSupplierCodeColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'fldProductAltSupplierCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.m_dtProductBarcodes.fldProductAltSupplierCodeColumn) = value
            End Set
        End Property

        Public Function IsfldProductAltSupplierCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtProductBarcodes.fldProductAltSupplierCodeColumn)
        End Function

        Public Sub SetfldProductAltSupplierCodeNull()
            Me(Me.m_dtProductBarcodes.fldProductAltSupplierCodeColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class clsDtProductBarcodesRowChangeEventArgs
        Inherits Global.System.EventArgs

        Private eventRow As clsDrProductBarcodes

        Private eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As clsDrProductBarcodes, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrProductBarcodes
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
