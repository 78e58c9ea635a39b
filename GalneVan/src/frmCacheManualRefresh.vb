''' <summary>
''' Shows the progress of a background refresh of six cached data tables, one list view row each,
''' and closes with an OK result once every table has loaded. On load it adds six "Pending..." rows,
''' starts the refresh and enables a polling timer. Each tick turns every table's state into row
''' text, enables Retry if any table failed, and, once all six are loaded, swaps the polling timer
''' for a close timer. Row order in PopulateTables must match the indexes used when polling.
''' </summary>
Public Class frmCacheManualRefresh
    ''' <summary>
    ''' Rows are added before the timer starts because each tick writes into rows by index and would
    ''' fail on an empty list.
    ''' </summary>
    Private Sub frmCacheManualRefresh_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Initialize Listview
        PopulateTables()
        'Start process
        Cache.BackgroundRefresh()
        'Start the form timer
        Me.timTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Timer for checking current process of each table
    ''' </summary>
    Private Sub timTimer_Tick(sender As Object, e As EventArgs) Handles timTimer.Tick
        'Update the GUI based on Jobs state
        CacheSetText(0, GetCacheStateText(Cache.ProductsSate))
        ' Each index is the row position set by PopulateTables, so 1 is the "Kit Data" row.
        CacheSetText(1, GetCacheStateText(Cache.KitsState))
        CacheSetText(2, GetCacheStateText(Cache.PriceBreaksState))
        CacheSetText(3, GetCacheStateText(Cache.CustomersState))
        CacheSetText(4, GetCacheStateText(Cache.DiscountsState))
        CacheSetText(5, GetCacheStateText(Cache.SpecialsState))
        'Check if retry can be enabled
        Me.butRetry.Enabled = Cache.ProductsSate = CacheAccessManager.CacheState.Failed OrElse Cache.KitsState = CacheAccessManager.CacheState.Failed OrElse Cache.PriceBreaksState = CacheAccessManager.CacheState.Failed OrElse Cache.CustomersState = CacheAccessManager.CacheState.Failed OrElse Cache.DiscountsState = CacheAccessManager.CacheState.Failed OrElse Cache.SpecialsState = CacheAccessManager.CacheState.Failed
        'Check if processes has completed and start close timer
        If Cache.ProductsSate = CacheAccessManager.CacheState.Loaded AndAlso Cache.KitsState = CacheAccessManager.CacheState.Loaded AndAlso Cache.PriceBreaksState = CacheAccessManager.CacheState.Loaded AndAlso Cache.CustomersState = CacheAccessManager.CacheState.Loaded AndAlso Cache.DiscountsState = CacheAccessManager.CacheState.Loaded AndAlso Cache.SpecialsState = CacheAccessManager.CacheState.Loaded Then
            ' Polling stops here, so the close timer is enabled only once and the form closes on
            ' that timer's first tick.
            Me.timTimer.Enabled = False
            Me.timCloseTimer.Enabled = True
        End If
    End Sub

    Private Sub timCloseTimer_Tick(sender As Object, e As EventArgs) Handles timCloseTimer.Tick
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' The next poll re-enables this button if any table is still Failed after the restart.
    ''' </summary>
    Private Sub butRetry_Click(sender As Object, e As EventArgs) Handles butRetry.Click
        'Disable button
        butRetry.Enabled = False
        'Restart
        Cache.BackgroundRefresh()
    End Sub

    Private Sub PopulateTables()
        'Products
        lvJobs.Items.Add(New ListViewItem(New String() {"Product Data", "Pending..."}))
        'Kits
        lvJobs.Items.Add(New ListViewItem(New String() {"Kit Data", "Pending..."}))
        'PriceBreaks
        lvJobs.Items.Add(New ListViewItem(New String() {"Price Break Data", "Pending..."}))
        'Customers
        lvJobs.Items.Add(New ListViewItem(New String() {"Customer Data", "Pending..."}))
        'Discounts
        lvJobs.Items.Add(New ListViewItem(New String() {"Discount Data", "Pending..."}))
        'Specials
        lvJobs.Items.Add(New ListViewItem(New String() {"Special Data", "Pending..."}))
    End Sub

    Private Sub CacheSetText(intIndex As Integer, strText As String)
        ' Text is written only when it differs, so the six rows are not reset on every tick.
        If Not Object.Equals(lvJobs.Items(intIndex).SubItems(1).Text, strText) Then
            lvJobs.Items(intIndex).SubItems(1).Text = strText
        End If
    End Sub
    ''' <summary>
    ''' Any state other than these four values shows as "Unknown".
    ''' </summary>
    Private Function GetCacheStateText(csState As CacheAccessManager.CacheState) As String
        'Set text based CacheState
        Select Case csState
            Case CacheAccessManager.CacheState.NotLoaded
                Return "Pending..."
            Case CacheAccessManager.CacheState.Loading
                Return "Loading..."
            Case CacheAccessManager.CacheState.Loaded
                Return "Complete"
            Case CacheAccessManager.CacheState.Failed
                Return "Failed"
            Case Else
                Return "Unknown"
        End Select
    End Function

End Class
