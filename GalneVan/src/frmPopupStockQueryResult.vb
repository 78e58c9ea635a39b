' Popup showing stock results for one product: the caller sets ProductCode and ProductDescription
' before the form loads, then a PcsProductQuery with no site plus one per site are queued on
' sqlbResults and started together.
Imports GalneVan.DB

Public Class frmPopupStockQueryResult
    Public Property ProductCode As String
    Public Property ProductDescription As String

    Private Sub frmPopupStockQueryResult_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        Me.lblPlu.Text = Me.ProductCode
        Me.lblProduct.Text = Me.ProductDescription
        Me.sqlbResults.Queries.Add(New PcsProductQuery(Nothing, Me.ProductCode, Me.ProductDescription))
        For Each s As Site In PcsProductQuery.GetSites()
            Me.sqlbResults.Queries.Add(New PcsProductQuery(s, Me.ProductCode, Me.ProductDescription))
        Next
        ' Queries start only after every site's query has been added.
        Me.sqlbResults.Queries.StartQueries()
    End Sub

End Class
