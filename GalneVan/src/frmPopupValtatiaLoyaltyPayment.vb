' Lets the user pay part of a sale with value from a loyalty card, moving through a scan page, an
' amount page and an error page in one container. A card number, from the scanner or typed on the
' keypad, is looked up and its point balance turned into whole cents of dollars. An amount entered
' on the second page is turned back into points and deducted inside a database transaction along
' with a new log record. On success the dialog returns OK and the caller reads Amount,
' CardPointsDeducted, LoyaltyCard and LoyaltyCardLog; the card found at lookup is the one that is
' later deducted.
Option Explicit On
Option Strict On
Imports Valtatia
Imports Valtatia.Barcoding
Imports System.Data.SqlClient

Public Class frmPopupValtatiaLoyaltyPayment
    Private m_plcCard As PosLoyaltyCard
    Private m_plclLog As PosLoyaltyCardLog
    Private m_decAmount As Decimal
    Private m_decCardBalanceDollars As Decimal
    ''' <summary>
    ''' Only set after a successful deduction, together with m_decAmount.
    ''' </summary>
    Private m_lngCardPointsDeducted As Long

    Private WithEvents m_srScan As ScanReceiver

    Public Property SaleID As Long
    Public Property MaxAmount As Decimal

    Public ReadOnly Property LoyaltyCard As PosLoyaltyCard
        Get
            Return m_plcCard
        End Get
    End Property

    Public ReadOnly Property LoyaltyCardLog As PosLoyaltyCardLog
        Get
            Return m_plclLog
        End Get
    End Property

    Public ReadOnly Property Amount As Decimal
        Get
            Return m_decAmount
        End Get
    End Property

    Public ReadOnly Property CardPointsDeducted As Long
        Get
            Return m_lngCardPointsDeducted
        End Get
    End Property

    Private Sub frmPopupPaymentValtatiaLoyalty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)

        m_srScan = New ScanReceiver()
        ShowScan()
    End Sub

    Private Sub frmPopupPaymentValtatiaLoyalty_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' The scanner is created in Load, so it exists here for the form's whole life.
        m_srScan.Dispose()
        m_srScan = Nothing
    End Sub

    Private Sub m_srScan_OnScanEvent(sender As Object, e As modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent
        If mpcContainer.SelectedPage Is mppScan Then
            txtEntry.Text = e.ScannerData
        End If

        ' The lookup runs for any non-empty scan. The scanner is switched off while the amount or
        ' error page shows, so in practice this only fires from the scan page.
        If Not String.IsNullOrEmpty(e.ScannerData) Then
            LoyaltyCardEntered(e.ScannerData)
        End If
    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        If mpcContainer.SelectedPage Is mppScan Then
            If Not String.IsNullOrEmpty(txtEntry.Text) Then
                LoyaltyCardEntered(txtEntry.Text)
            End If
        ElseIf mpcContainer.SelectedPage Is mppAmount Then
            Dim decEnteredDollars As Decimal

            ' The amount box is prefilled with currency text, so the currency symbol and thousands
            ' separators must be accepted. No sign style is allowed, so negative input fails to
            ' parse and nothing happens.
            If Decimal.TryParse(txtAmount.Text, Globalization.NumberStyles.AllowDecimalPoint Or Globalization.NumberStyles.AllowCurrencySymbol Or Globalization.NumberStyles.AllowThousands, Nothing, decEnteredDollars) Then
                decEnteredDollars = RoundMoneyToWholeCents(decEnteredDollars)
                ' Amounts of zero or above MaxAmount are ignored and the page stays open.
                If decEnteredDollars <= MaxAmount AndAlso decEnteredDollars > 0 Then
                    LoyaltyCardValueEntered(decEnteredDollars)
                End If
            End If
        End If
    End Sub

    Private Sub butErrorBack_Click(sender As Object, e As EventArgs) Handles butErrorBack.Click
        ShowScan()
    End Sub

    Private Sub LoyaltyCardEntered(ByVal strCardNumber As String)
        ' Attempt to load the card
        Using objConnection As SqlConnection = New SqlConnection(g_strConnectionString)
            objConnection.Open()
            m_plcCard = PosLoyaltyCard.LoadByCardNumber(strCardNumber, objConnection, Nothing)
            objConnection.Close()
        End Using

        ' A card with no issued date is treated the same as an unknown number.
        If m_plcCard Is Nothing OrElse Not m_plcCard.CardIssuedDate.HasValue Then
            ShowError("Loyalty card number not found.")
            Return
        End If

        ' Retrieve the current balance
        m_decCardBalanceDollars = Math.Floor(m_plcCard.CardBalance * Config.LoyaltyRedeemRate * 100) / 100
        If m_decCardBalanceDollars <= 0 Then
            ShowError("Loyalty card is empty.")
            Return
        End If

        ' The prompt and default amount are the smaller of the sale limit and the card value.
        ShowAmount(Math.Min(MaxAmount, m_decCardBalanceDollars))
    End Sub

    Private Sub LoyaltyCardValueEntered(ByVal decValue As Decimal)
        ' Rounds points up so the card never yields more than it is charged for. For example, at a
        ' rate of 0.03, 5.00 / 0.03 = 166.67, so 167 points are taken.
        Dim lngPointsDeduced As Long = CType(Math.Ceiling(decValue / Config.LoyaltyRedeemRate), Long)
        Dim blnDeductionSuccessful As Boolean

        Using objConnection As New SqlConnection(g_strConnectionString)
            objConnection.Open()
            Using objTransaction As SqlTransaction = objConnection.BeginTransaction()
                Try
                    ' Reloads the card inside the transaction so the deduction works from its
                    ' current balance.
                    m_plcCard.RefreshForUpdate(objConnection, objTransaction)
                    blnDeductionSuccessful = m_plcCard.DeductBalance(lngPointsDeduced, objConnection, objTransaction)

                    If Not blnDeductionSuccessful Then
                        objTransaction.Rollback()
                    Else
                        m_plclLog = New PosLoyaltyCardLog(m_plcCard.CardID, SaleID, Nothing, Nothing, decValue, lngPointsDeduced)
                        ' The log is saved in the same transaction, so the deduction and its log
                        ' commit or roll back together.
                        m_plclLog.Save(objConnection, objTransaction)
                        objTransaction.Commit()
                    End If
                Catch ex As Exception
                    blnDeductionSuccessful = False
                    objTransaction.Rollback()
                    ShowError("There was an error deducting value for the loyalty card." & vbCrLf & vbCrLf & ex.Message)
                    ' Returning here leaves DialogResult unset, so the form stays on the error
                    ' page.
                    Return
                End Try
            End Using
            objConnection.Close()
        End Using

        If blnDeductionSuccessful Then
            m_decAmount = decValue
            m_lngCardPointsDeducted = lngPointsDeduced
            ' Setting DialogResult closes a modal form; the Closed handler then disposes the
            ' scanner.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            ShowError("Could not deduct value from loyalty card. Card would have gone into negative balance.")
        End If
    End Sub

    Private Sub ShowScan()
        mpcContainer.SelectedPage = mppScan
        m_srScan.Enabled = True
        ' Only the visible page's text box is enrolled, so keypad input reaches one box at a time.
        atmManager.EnrolledTextboxes.Clear()
        atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtEntry})

        atmManager.ActiveTextbox = txtEntry
        atmManager.KeyInputControl = kpKeypad
        txtEntry.Text = String.Empty
        txtEntry.Focus()
        Me.ActiveControl = txtEntry
    End Sub

    Private Sub ShowAmount(ByVal decMaxValue As Decimal)
        m_srScan.Enabled = False
        lblAmountPrompt.Text = "Enter up to " & decMaxValue.ToString("C2")
        mpcContainer.SelectedPage = mppAmount
        atmManager.EnrolledTextboxes.Clear()
        atmManager.EnrolledTextboxes.AddRange(New TextBox() {txtAmount})

        atmManager.ActiveTextbox = txtAmount
        atmManager.KeyInputControl = kpAmount
        txtAmount.Text = decMaxValue.ToString("C2")
        txtAmount.Focus()
        ' Selecting the prefilled maximum lets the first keypress replace it.
        txtAmount.SelectAll()
        Me.ActiveControl = txtAmount
    End Sub

    Private Sub ShowError(ByVal strErrorText As String)
        m_srScan.Enabled = False
        lblErrorText.Text = strErrorText
        mpcContainer.SelectedPage = mppError
    End Sub
End Class
