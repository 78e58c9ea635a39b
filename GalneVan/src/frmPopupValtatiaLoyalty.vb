' A popup form for viewing the loyalty card already assigned or choosing a new one by scanner or
' keypad entry. It moves between a scan page, a card details page and an error page through
' ShowScan, ShowCard and ShowError, and each of them also switches the scanner and keypad
' enrolment. A number that is entered is looked up in the database. When the card is found it
' becomes CurrentLoyaltyCard and the form closes with OK; when it is not found the error page is
' shown. The caller sets CurrentLoyaltyCard before showing the form and reads it after OK, where
' Nothing means the card was removed.
Imports System.Data.SqlClient
Imports Valtatia.Logging

Public Class frmPopupValtatiaLoyalty
    Private WithEvents m_srScan As ScanReceiver
    Public Property CurrentLoyaltyCard As PosLoyaltyCard

    Private Sub frmPopupPaymentValtatiaLoyalty_Load(sender As Object, e As EventArgs) Handles Me.Load
        g_objDisplayManager.CheckFormBounds(Me)

        ' The scanner must exist before ShowCard or ShowScan runs, because both set its Enabled
        ' property.
        m_srScan = New ScanReceiver

        If CurrentLoyaltyCard IsNot Nothing Then
            ShowCard()
        Else
            ShowScan()
        End If
    End Sub


    Private Sub frmPopupPaymentValtatiaLoyalty_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' This assumes Load has run, since it dereferences the scanner without a check.
        m_srScan.Dispose()
        m_srScan = Nothing
    End Sub


    Private Sub m_srScan_OnScanEvent(sender As Object, e As modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent
        ' The scanned text is only echoed on the scan page, but the lookup is attempted whatever
        ' page is showing.
        If mpcContainer.SelectedPage Is mppScan Then txtEntry.Text = e.ScannerData

        If Not String.IsNullOrEmpty(e.ScannerData) Then LoyaltyCardEntered(e.ScannerData)
    End Sub


    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        ' This fires at the end of keypad entry and submits only from the scan page with non-empty
        ' text.
        If mpcContainer.SelectedPage Is mppScan AndAlso Not String.IsNullOrEmpty(txtEntry.Text) Then LoyaltyCardEntered(txtEntry.Text)
        Return
    End Sub


    Private Sub butChangeCard_Click(sender As Object, e As EventArgs) Handles butChangeCard.Click
        ShowScan()
    End Sub


    Private Sub butUnselectCard_Click(sender As Object, e As EventArgs) Handles butUnselectCard.Click
        ' Returning OK with no card tells the caller the card was removed.
        CurrentLoyaltyCard = Nothing

        DialogResult = DialogResult.OK
    End Sub


    Private Sub butErrorBack_Click(sender As Object, e As EventArgs) Handles butErrorBack.Click
        ' A failed lookup leaves CurrentLoyaltyCard unchanged, so going back returns to the card
        ' that was assigned before the failed lookup.
        If CurrentLoyaltyCard IsNot Nothing Then
            ShowCard()
        Else
            ShowScan()
        End If
    End Sub


#Region "Private Functions"
    Private Sub LoyaltyCardEntered(strCardNumber As String)
        Dim plcCard As PosLoyaltyCard

        Using sql As SqlConnection = New SqlConnection(g_strConnectionString)
            sql.Open()
            plcCard = PosLoyaltyCard.LoadByCardNumber(strCardNumber, sql, Nothing)
            sql.Close()
        End Using

        ' A card that is not found keeps the dialog open and leaves the previous card in place.
        If plcCard Is Nothing Then
            ShowError("Loyalty card not found.")
            Return
        End If

        CurrentLoyaltyCard = plcCard
        DialogResult = DialogResult.OK
    End Sub


    Private Sub ShowCard()
        PopulateData(CurrentLoyaltyCard)
        mpcContainer.SelectedPage = mppMain
        ' The scanner is disabled here, so only ShowScan turns scanning back on.
        m_srScan.Enabled = False

        ' Clearing the enrolled boxes detaches keypad input from txtEntry.
        atmManager.EnrolledTextboxes.Clear()
        ActiveControl = Nothing
    End Sub


    Private Sub ShowScan()
        mpcContainer.SelectedPage = mppScan
        m_srScan.Enabled = True

        atmManager.EnrolledTextboxes.Clear()
        atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtEntry})
        atmManager.ActiveTextbox = txtEntry
        atmManager.KeyInputControl = kpKeypad

        ' The box is cleared so a new number is not appended to an earlier entry.
        txtEntry.Text = String.Empty
        txtEntry.Focus()
        ActiveControl = txtEntry
    End Sub


    Private Sub ShowError(strErrorText As String)
        lblErrorText.Text = strErrorText
        mpcContainer.SelectedPage = mppError
        m_srScan.Enabled = False

        atmManager.EnrolledTextboxes.Clear()
        ActiveControl = Nothing
    End Sub


    Private Sub PopulateData(plcCard As PosLoyaltyCard)
        Dim lstCardHistory As List(Of PosLoyaltyCardLog) = Nothing
        Dim dbcCustomer As DbPcsCustomer = Nothing

        If plcCard IsNot Nothing Then
            Using sql As SqlConnection = New SqlConnection(g_strConnectionString)
                sql.Open()
                lstCardHistory = PosLoyaltyCardLog.LoadByCardID(plcCard.CardID, sql, Nothing)

                If plcCard.CustomerID.HasValue Then
                    dbcCustomer = DbPcsCustomer.LoadByID(plcCard.CustomerID.Value, sql, Nothing)
                End If
                sql.Close()
            End Using

            ' Negating CompareTo sorts newest first. For example, comparing 10:00 with 11:00 gives
            ' -1, which becomes 1, so 11:00 sorts first.
            lstCardHistory.Sort(Function(l, r)
                                    Return 0 - l.CardLogTimestamp.CompareTo(r.CardLogTimestamp)
                                End Function)
        End If

        If plcCard Is Nothing Then
            lblCardNumber.Text = "Not Set"
            lblCurrentBalance.Text = String.Empty
            lblRegisteredTo.Text = String.Empty

            dgvHistory.AutoGenerateColumns = False
            dgvHistory.DataSource = Nothing

            Return
        End If

        lblCardNumber.Text = plcCard.CardNumber
        lblCurrentBalance.Text = CStr(plcCard.CardBalance)
        ' "-" is shown when the card has no customer ID or the customer lookup returned nothing.
        lblRegisteredTo.Text = If(dbcCustomer?.fldCustomerName, "-")

        dgvHistory.AutoGenerateColumns = False
        dgvHistory.DataSource = lstCardHistory
    End Sub
#End Region
End Class
