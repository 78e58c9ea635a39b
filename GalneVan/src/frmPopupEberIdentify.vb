Imports Valtatia.Logging

''' <summary>
''' Identifies an Eber member, by the QR code on their phone or by phone number, and closes with
''' OK and UserInfo set once the member is found. A QrCode set before showing is looked up at once;
''' otherwise the operator scans or keys in the number. Used by the sale screen when a member's QR
''' code is scanned, and by frmPopupEberRedeem before listing the member's rewards.
''' </summary>
Public Class frmPopupEberIdentify

    ''' <summary>
    ''' Sent with every phone number, as frmPopupEberEarn does.
    ''' </summary>
    Private Const PHONE_CODE As String = "AU"

#Region "Variables"

    ' Scan receiver
    Private WithEvents m_srScan As ScanReceiver

#End Region

#Region "Properties"

    Public Property QrCode As String
    Public Property UserInfo As Valtatia.EberApi.Models.UserInfo

#End Region

#Region "Dialogue Management"

    Private Sub frmPopupEberIdentify_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Make sure that the form is visible on the current screen
        g_objDisplayManager.CheckFormBounds(Me)

        ' Start scanner processing; it stays off until the identification page is shown
        m_srScan = New ScanReceiver()
        m_srScan.Enabled = False

        ' Configure API integration
        Valtatia.EberApi.EberIntegration.ApiKey = Config.EberApiKey
        Valtatia.EberApi.EberIntegration.BaseUrl = Config.EberBaseUrl

        If Not String.IsNullOrEmpty(QrCode) Then
            IdentifyCustomer(Nothing, Nothing, QrCode)
        Else
            ShowIdentScreen()
        End If

    End Sub

    Private Sub frmPopupEberIdentify_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed

        If (m_srScan IsNot Nothing) Then
            m_srScan.Dispose()
            m_srScan = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The keypad is bound only while the identification page is shown, as in frmPopupEberEarn.
    ''' </summary>
    Private Sub mpcContainer_SelectedPageChanged(sender As Object, e As EventArgs) Handles mpcContainer.SelectedPageChanged

        If (mpcContainer.SelectedPage Is mppIdent) Then
            atmInput.KeyInputControl = kpIdentPhoneKeypad
            atmInput.EnrolledTextboxes.Clear()
            atmInput.EnrolledTextboxes.Add(txtIdentPhoneNo)
            atmInput.ActiveTextbox = txtIdentPhoneNo
            txtIdentPhoneNo.Focus()
        Else
            atmInput.KeyInputControl = Nothing
            atmInput.ActiveTextbox = Nothing
            atmInput.EnrolledTextboxes.Clear()
        End If

    End Sub

#End Region

#Region "Controls"

    Private Sub kpIdentPhoneKeypad_InputEnter() Handles kpIdentPhoneKeypad.InputEnter
        m_srScan.Enabled = False
        IdentifyCustomer(txtIdentPhoneNo.Text, PHONE_CODE, Nothing)
    End Sub

    ''' <summary>
    ''' Scans are acted on only while the identification page is shown.
    ''' </summary>
    Private Sub m_srScan_OnScanEvent(sender As Object, e As modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent
        If (mpcContainer.SelectedPage Is mppIdent) Then
            m_srScan.Enabled = False
            IdentifyCustomer(Nothing, Nothing, e.ScannerData)
        End If
    End Sub

    Private Sub butIdentCancel_Click(sender As Object, e As EventArgs) Handles butIdentCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Retry goes back to identification, so a failed QR code can be scanned again or a phone
    ''' number keyed in instead.
    ''' </summary>
    Private Sub butErrorRetry_Click(sender As Object, e As EventArgs) Handles butErrorRetry.Click
        ShowIdentScreen()
    End Sub

#End Region

#Region "Subs"

    Private Sub ShowIdentScreen()
        mpcContainer.SelectedPage = mppIdent
        Me.ActiveControl = txtIdentPhoneNo
        txtIdentPhoneNo.SelectAll()
        m_srScan.Enabled = True
    End Sub

    ''' <summary>
    ''' Looks the member up by whichever identifier is given. On success the form closes with OK;
    ''' a failed lookup, an unknown member included, shows the error page.
    ''' </summary>
    Private Async Sub IdentifyCustomer(strPhone As String, strPhoneCode As String, strQrCode As String)
        lblCommsStatus.Text = "Please wait, identifying customer..."
        mpcContainer.SelectedPage = mppComms

        Try
            Me.UserInfo = Await Valtatia.EberApi.EberIntegration.GetUserInfoAsync(strPhone, strPhoneCode, Nothing, strQrCode, Nothing)
            Log.LogInfo("Eber member identified: " & Me.UserInfo.ToString())
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Log.LogError("Error identifying Eber user", ex)
            lblErrorText.Text = ex.Message
            mpcContainer.SelectedPage = mppError
        End Try
    End Sub

#End Region

End Class
