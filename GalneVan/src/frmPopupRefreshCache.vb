''' <summary>
''' Shows the progress of a background cache refresh. Loading the form starts the refresh and a
''' timer, and each tick polls eight cache section states into labels. When none is pending or
''' loading, polling stops. Any failure enables Close, which returns Cancel; otherwise the form
''' closes itself with OK.
''' </summary>
Public Class frmPopupRefreshCache

    Private Sub frmPopupRefreshCache_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
        Cache.BackgroundRefresh()

        timUpdateTimer.Enabled = True
    End Sub

    Private Sub butClose_Click(sender As Object, e As EventArgs) Handles butClose.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub timUpdateTimer_Tick(sender As Object, e As EventArgs) Handles timUpdateTimer.Tick
        ' Both flags start False on each tick and only UpdateStatus sets them True, so a single
        ' pending section keeps polling and a single failure fails the whole refresh.
        Dim blnStillRunning As Boolean
        Dim blnHasError As Boolean
        UpdateStatus(Cache.ProductsSate, lblProducts, blnStillRunning, blnHasError)
        UpdateStatus(Cache.KitsState, lblKits, blnStillRunning, blnHasError)
        UpdateStatus(Cache.PriceBreaksState, lblPriceBreaks, blnStillRunning, blnHasError)
        UpdateStatus(Cache.CustomersState, lblCustomers, blnStillRunning, blnHasError)
        UpdateStatus(Cache.DiscountsState, lblDiscounts, blnStillRunning, blnHasError)
        UpdateStatus(Cache.SpecialsState, lblSpecials, blnStillRunning, blnHasError)
        UpdateStatus(Cache.ProductOptionsState, lblProductOptions, blnStillRunning, blnHasError)
        UpdateStatus(Cache.ProductAddonsState, lblProductAddons, blnStillRunning, blnHasError)

        ' Example: six Loaded, one Loading and one Failed keeps polling. Seven Loaded and one
        ' Failed stops polling and enables Close.
        If blnStillRunning = False Then
            timUpdateTimer.Enabled = False
            If blnHasError = True Then
                butClose.Enabled = True
            Else
                ' Repaints so the final labels are visible during the 200 ms pause before closing.
                Refresh()
                Threading.Thread.Sleep(200)
                DialogResult = DialogResult.OK
                Close()
            End If
        End If
    End Sub

    Private Sub UpdateStatus(csState As CacheAccessManager.CacheState, lblLabel As Label, ByRef blnStillRunning As Boolean, ByRef blnHasError As Boolean)
        ' Any other state leaves the label and flags unchanged.
        Select Case csState
            Case CacheAccessManager.CacheState.NotLoaded
                lblLabel.ForeColor = Color.Gray
                lblLabel.Text = "Pending..."
                blnStillRunning = True
            Case CacheAccessManager.CacheState.Loading
                lblLabel.ForeColor = Color.Gray
                lblLabel.Text = "Loading..."
                blnStillRunning = True
            Case CacheAccessManager.CacheState.Loaded
                lblLabel.ForeColor = Color.Green
                lblLabel.Text = "Loaded"
            Case CacheAccessManager.CacheState.Failed
                lblLabel.ForeColor = Color.Red
                lblLabel.Text = "Failed"
                blnHasError = True
        End Select
    End Sub
End Class
