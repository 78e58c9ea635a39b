''' <summary>
''' Edits a search filter for a pick list. Load copies the Filter property into five text boxes and
''' a fulfilled combo. Search writes the controls back, creating a filter if none was given, and
''' closes with OK. Clear resets the controls without closing. Cancel closes and leaves Filter
''' unchanged. Callers set Filter before showing the dialog and read it after OK.
''' </summary>
Public Class frmPopupShopifyPickSearch
    Public Property Filter As frmPopupShopifyPick.ShopifyPickFilter
    Private Sub frmPopupShopifyPickSearch_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        atmManager.EnrolledTextboxes.Add(txtOrderNo)
        atmManager.EnrolledTextboxes.Add(txtFirstName)
        atmManager.EnrolledTextboxes.Add(txtLastName)
        atmManager.EnrolledTextboxes.Add(txtTelephone)
        atmManager.EnrolledTextboxes.Add(txtEmail)

        txtOrderNo.Text = If(Filter?.OrderNo, String.Empty)
        txtFirstName.Text = If(Filter?.FirstName, String.Empty)
        txtLastName.Text = If(Filter?.LastName, String.Empty)
        txtTelephone.Text = If(Filter?.Telephone, String.Empty)
        txtEmail.Text = If(Filter?.Email, String.Empty)
        ' Maps Fulfilled to a combo index: Nothing gives 0, False gives 1 and True gives 2. With
        ' no filter at all the default is 1, not 0.
        cmbFulfilled.SelectedIndex = If(Filter Is Nothing,
            1,
            If(Filter.Fulfilled.HasValue,
               If(Filter.Fulfilled.Value,
                  2,
                  1),
               0))
    End Sub

    Private Sub butSearch_Click(sender As Object, e As EventArgs) Handles butSearch.Click
        If Filter Is Nothing Then Filter = New frmPopupShopifyPick.ShopifyPickFilter
        Filter.OrderNo = txtOrderNo.Text
        Filter.FirstName = txtFirstName.Text
        Filter.LastName = txtLastName.Text
        Filter.Telephone = txtTelephone.Text
        Filter.Email = txtEmail.Text
        ' Reverses the Load mapping: index 0 gives an empty Boolean?, index 1 gives False and
        ' index 2 gives True.
        Filter.Fulfilled = If(cmbFulfilled.SelectedIndex <> 0,
                              cmbFulfilled.SelectedIndex = 2,
                              New Boolean?)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub butClear_Click(sender As Object, e As EventArgs) Handles butClear.Click
        txtOrderNo.Text = String.Empty
        txtFirstName.Text = String.Empty
        txtLastName.Text = String.Empty
        txtTelephone.Text = String.Empty
        txtEmail.Text = String.Empty
        ' Clear picks index 0, which means no fulfilled condition, unlike Load's default of 1 when
        ' there is no filter.
        cmbFulfilled.SelectedIndex = 0
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
