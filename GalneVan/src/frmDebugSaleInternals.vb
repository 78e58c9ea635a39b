''' <summary>
''' Debug view of the sale being entered: the sale record's fields beside the sale-line table the
''' sale screen works on, columns hidden from the sale display included.
''' </summary>
Public Class frmDebugSaleInternals

    Public Property SaleDataRow As Object
    Public Property SaleDataTable As DataTable

    Private Sub frmDebugSaleInternals_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        pgSale.SelectedObject = SaleDataRow
        dgvLines.DataSource = SaleDataTable
    End Sub

End Class
