Imports System.Data.SqlClient

Public Class frmPopupValtatiaLoyaltyCheck

    Private WithEvents m_srScan As ScanReceiver

    Private Sub frmPopupPaymentValtatiaLoyalty_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Fix position if outside visible bounds
        g_objDisplayManager.CheckFormBounds(Me)

        'Setup scan receiver
        m_srScan = New ScanReceiver()

        'Show the initial prompt
        ShowScan()
    End Sub

    Private Sub frmPopupPaymentValtatiaLoyalty_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        'Dispose of scan receiver
        m_srScan.Dispose()
        m_srScan = Nothing
    End Sub

    ''' <summary>
    ''' Scans are ignored unless the entry page is showing, even if one arrives while the receiver
    ''' is being disabled.
    ''' </summary>
    Private Sub m_srScan_OnScanEvent(sender As Object, e As modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent
        'Only process if we are still on the first page.
        If mpcContainer.SelectedPage Is mppScan Then
            'Copy to text box.
            txtEntry.Text = e.ScannerData

            'Check for card
            If Not String.IsNullOrEmpty(e.ScannerData) Then
                LoyaltyCardEntered(e.ScannerData)
            End If
        End If
    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        'Only process if we are still on the first page.
        If mpcContainer.SelectedPage Is mppScan Then
            'Check for card
            If Not String.IsNullOrEmpty(txtEntry.Text) Then
                LoyaltyCardEntered(txtEntry.Text)
            End If
        End If
    End Sub

    Private Sub butErrorBack_Click(sender As Object, e As EventArgs) Handles butErrorBack.Click
        'Reset back to entry screen
        ShowScan()
    End Sub

    Private Sub butResultBack_Click(sender As Object, e As EventArgs) Handles butResultBack.Click
        'Reset back to entry screen
        ShowScan()
    End Sub

    Private Sub LoyaltyCardEntered(ByVal strCardNumber As String)
        'Check for a matching card
        Dim cCard As PosLoyaltyCard
        Dim lstLogs As List(Of PosLoyaltyCardLog) = Nothing
        Dim cRegisteredCustomer As DbPcsCustomer = Nothing
        ' All lookups finish on one connection before any page changes, so a failed query leaves
        ' the entry page as it was.
        Using cn As New SqlConnection(g_strConnectionString)
            cn.Open()
            'Load card
            cCard = PosLoyaltyCard.LoadByCardNumber(strCardNumber, cn, Nothing)

            If cCard IsNot Nothing Then
                'Load logs
                lstLogs = PosLoyaltyCardLog.LoadByCardID(cCard.CardID, cn, Nothing)

                'Load customer
                If cCard.CustomerID.HasValue Then
                    cRegisteredCustomer = DbPcsCustomer.LoadByID(cCard.CustomerID.Value, cn, Nothing)

                End If
            End If

            cn.Close()
        End Using

        If cCard Is Nothing Then
            'Card not found
            ShowError("Loyalty card not found.")
        Else
            'Show results
            ShowResult(cCard, lstLogs, cRegisteredCustomer)
        End If
    End Sub

    Private Sub ShowScan()
        'Set page
        mpcContainer.SelectedPage = mppScan

        'Set manager
        m_srScan.Enabled = True
        ' Only txtEntry is enrolled while on the entry page. The other pages clear the list so
        ' keypad input has no target.
        atmManager.EnrolledTextboxes.Clear()
        atmManager.EnrolledTextboxes.AddRange({txtEntry})
        atmManager.ActiveTextbox = txtEntry
        atmManager.KeyInputControl = kpKeypad

        'Setup UI
        txtEntry.Text = String.Empty
        txtEntry.Focus()
        Me.ActiveControl = txtEntry
    End Sub

    ''' <summary>
    ''' Only called once a card is found, so lstLogs is always a loaded list here, never Nothing.
    ''' </summary>
    Private Sub ShowResult(ByVal plcCard As PosLoyaltyCard, ByVal lstLogs As List(Of PosLoyaltyCardLog), ByVal cCustomer As DbPcsCustomer)
        'Sort logs
        lstLogs.Sort(Function(l, r) (0 - l.CardLogTimestamp.CompareTo(r.CardLogTimestamp)))

        'Setup UI
        lblCardNumber.Text = plcCard.CardNumber
        lblCurrentBalance.Text = CStr(plcCard.CardBalance)
        ' Shows "-" when the card has no CustomerID or no customer was loaded.
        lblRegisteredTo.Text = If(cCustomer?.fldCustomerName, "-")
        ' Set before binding so only the three designer columns show, each matched to a log
        ' property by DataPropertyName.
        dgvHistory.AutoGenerateColumns = False
        dgvHistory.DataSource = lstLogs

        'Show the result prompt
        mpcContainer.SelectedPage = mppResult

        'Set manager
        m_srScan.Enabled = False
        atmManager.EnrolledTextboxes.Clear()
        ' Takes focus off txtEntry, which is now hidden.
        Me.ActiveControl = Nothing
    End Sub

    Private Sub ShowError(ByVal strErrorText As String)
        'Show error
        lblErrorText.Text = strErrorText

        mpcContainer.SelectedPage = mppError

        'Set manager
        m_srScan.Enabled = False
        atmManager.EnrolledTextboxes.Clear()
        Me.ActiveControl = Nothing
    End Sub

End Class
