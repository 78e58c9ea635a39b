' Awards Eber loyalty points for a finished sale. On load it turns the sale lines into Eber sale
' items and sets the API key and base URL. It then either issues points at once for a known
' UserInfo, looks the customer up by a preset e-mail or phone, or shows the identification page,
' where a keypad entry or a scanned QR code starts the lookup. Every lookup path calls
' GetUserInfoAsync and then IssuePointsAsync, and progress, errors and success are shown by
' switching pages of mpcContainer. The scanner is enabled only while the identification page waits
' for input, and it is disabled as soon as a lookup starts.
Imports Valtatia.Logging

Public Class frmPopupEberEarn

    ''' <summary>
    ''' Used as the phone code for both the preset UserPhone lookup and the keypad lookup, so every
    ''' phone lookup started from this form uses it.
    ''' </summary>
    Private Const PHONE_CODE As String = "AU"

#Region "Variables"

    ' Scan receiver
    Private WithEvents m_srScan As ScanReceiver

    ' Items for sale
    Private m_lstEberSaleLines As List(Of Valtatia.EberApi.Models.SaleItem)

#End Region

#Region "Properties"

    ''' <summary>
    ''' Must be set before the form is shown: Load calls GetSaleItems, which loops over
    ''' Sale.SaleLines outside any Try, and IssuePointsAsync reads its total, ID and notes.
    ''' </summary>
    Public Property Sale As Sale
    ''' <summary>
    ''' Nothing means "not given"; an empty string still counts as given and selects the e-mail
    ''' lookup in Load.
    ''' </summary>
    Public Property UserEmail As String
    Public Property UserPhone As String
    ''' <summary>
    ''' Load checks these in a fixed order: UserInfo first, then UserEmail, then UserPhone. Only the
    ''' first one that is not Nothing is used.
    ''' </summary>
    Public Property UserInfo As Valtatia.EberApi.Models.UserInfo

#End Region

#Region "Dialogue Management"

    Private Sub frmPopupEberEarn_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Make sure that the form is visible on the current screen
        g_objDisplayManager.CheckFormBounds(Me)
        Log.LogDebug("Eber Load")

        ' Pre-parse items for sale
        Log.LogDebug("Eber Load GetSaleItems")
        ' Built once, before any lookup starts, so every issuing path sends the same item list
        ' held in m_lstEberSaleLines.
        m_lstEberSaleLines = GetSaleItems()

        ' Start scanner processing
        m_srScan = New ScanReceiver()
        ' Created disabled so that a scan cannot start a second lookup while an automatic lookup
        ' runs; only the manual identification branch below enables it.
        m_srScan.Enabled = False

        ' Configure API integration
        Valtatia.EberApi.EberIntegration.ApiKey = Config.EberApiKey
        ' These shared settings must be assigned before any of the branches below makes an API
        ' call.
        Valtatia.EberApi.EberIntegration.BaseUrl = Config.EberBaseUrl

        ' User already identified?
        If (UserInfo IsNot Nothing) Then
            Log.LogDebug("Eber Load using UserInfo")
            ' These are Async Sub calls, so each returns at its first Await; Load then finishes
            ' while the request carries on in the background.
            StartIssuePointsWithUserInfo(UserInfo)
        ElseIf (UserEmail IsNot Nothing) Then
            Log.LogDebug("Eber Load using UserEmail")
            IdentifyCustomerByEmail(UserEmail)
        ElseIf (UserPhone IsNot Nothing) Then
            Log.LogDebug("Eber Load using UserPhone")
            IdentifyCustomerByPhoneNo(UserPhone, PHONE_CODE)
        Else
            ' Identify customer
            Log.LogDebug("Eber Load no predefined user")
            ' Setting the page raises mpcContainer_SelectedPageChanged, which hooks the keypad up
            ' to txtIdentPhoneNo.
            mpcContainer.SelectedPage = mppIdent
            Me.ActiveControl = txtIdentPhoneNo
            m_srScan.Enabled = True
        End If

        Log.LogDebug("Eber Load Done")

    End Sub

    Private Sub frmPopupEberEarn_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed

        ' Close the form cleanly
        Log.LogDebug("Eber Close")
        ' The field is set to Nothing after disposal, so this check stops a second Dispose if
        ' Closed runs again.
        If (m_srScan IsNot Nothing) Then
            m_srScan.Dispose()
            m_srScan = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Keypad input is attached only while the identification page is shown. On any other page the
    ''' enrolled textboxes are cleared, so keys cannot reach the phone box during comms, error or
    ''' success.
    ''' </summary>
    Private Sub mpcContainer_SelectedPageChanged(sender As Object, e As EventArgs) Handles mpcContainer.SelectedPageChanged
        Log.LogDebug("Eber SelectedPageChanged")

        ' Support for phone identification
        If (mpcContainer.SelectedPage Is mppIdent) Then
            atmInput.KeyInputControl = kpIdentPhoneKeypad
            ' Clearing before adding keeps txtIdentPhoneNo enrolled only once when the page is
            ' selected again, for example after Retry.
            atmInput.EnrolledTextboxes.Clear()
            atmInput.EnrolledTextboxes.Add(txtIdentPhoneNo)
            atmInput.ActiveTextbox = txtIdentPhoneNo
            txtIdentPhoneNo.Focus()
        Else
            atmInput.KeyInputControl = Nothing
            atmInput.ActiveTextbox = Nothing
            atmInput.EnrolledTextboxes.Clear()
        End If

        Log.LogDebug("Eber SelectedPageChanged Done")
    End Sub

#End Region

#Region "Controls: kpIdentPhoneKeypad"

    ''' <summary>
    ''' The scanner is disabled first so that a scan during the phone lookup cannot start a second,
    ''' concurrent lookup. The text is passed as typed, without any check, so an empty entry still
    ''' goes to the API.
    ''' </summary>
    Private Sub kpIdentPhoneKeypad_InputEnter() Handles kpIdentPhoneKeypad.InputEnter
        Log.LogDebug("Eber kpIdentPhoneKeypad.InputEnter")

        ' Stop scan processing
        m_srScan.Enabled = False

        ' Identify customer
        IdentifyCustomerByPhoneNo(txtIdentPhoneNo.Text, PHONE_CODE)
        Log.LogDebug("Eber kpIdentPhoneKeypad.InputEnter Done")
    End Sub

#End Region

#Region "Controls: Scanner Hooks"

    ''' <summary>
    ''' A scan is acted on only while the identification page is shown. Disabling the scanner before
    ''' the lookup stops repeated scans from starting overlapping requests.
    ''' </summary>
    Private Sub m_srScan_OnScanEvent(sender As Object, e As modPosEventArgs.ScannerEventArgs) Handles m_srScan.OnScanEvent
        Log.LogDebug("Eber m_srScan.OnScanEvent")

        ' State mangement
        If (mpcContainer.SelectedPage Is mppIdent) Then

            ' Identifying loyalty customer
            m_srScan.Enabled = False
            Log.LogDebug("Eber m_srScan.OnScanEvent Identifying")
            ' The raw ScannerData string is passed on as the QR code value.
            IdentifyCustomerByQrCode(e.ScannerData)
        End If
        Log.LogDebug("Eber m_srScan.OnScanEvent Done")
    End Sub

#End Region

#Region "Controls: butIdentCancel"

    Private Sub butIdentCancel_Click(sender As Object, e As EventArgs) Handles butIdentCancel.Click
        Log.LogDebug("Eber butIdentCancel.Click")
        ' The form closes only on a Yes answer. DialogResult.Cancel tells the caller that no
        ' points were issued.
        If (MsgBox("Are you sure you want to abort issuing Eber loyalty points?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Abort") = MsgBoxResult.Yes) Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If
        Log.LogDebug("Eber butIdentCancel.Click Done")
    End Sub

#End Region

#Region "Controls: butErrorRetry"

    ''' <summary>
    ''' Retry always goes back to manual identification, even when the failed attempt came from a
    ''' preset UserInfo, e-mail or phone. It also re-enables the scanner, and SelectAll lets new
    ''' typing replace the previous number.
    ''' </summary>
    Private Sub butErrorRetry_Click(sender As Object, e As EventArgs) Handles butErrorRetry.Click
        Log.LogDebug("Eber butErrorRetry.Click")
        mpcContainer.SelectedPage = mppIdent
        Me.ActiveControl = txtIdentPhoneNo
        txtIdentPhoneNo.SelectAll()
        m_srScan.Enabled = True
        Log.LogDebug("Eber butErrorRetry.Click Done")
    End Sub

#End Region

#Region "Subs"

    ''' <summary>
    ''' Builds one SaleItem per sale line, in sale order, using the line's description, total,
    ''' quantity, unit price and product code. The category comes from the cached product and
    ''' depends on Config.EberCategorySource. For example, with ProductGrade and a cached product of
    ''' grade "A", the category is "A". If the code is not cached, the line is still sent, with a
    ''' Nothing category.
    ''' </summary>
    Private Function GetSaleItems() As List(Of Valtatia.EberApi.Models.SaleItem)
        Dim lstSaleItems As New List(Of Valtatia.EberApi.Models.SaleItem)

        Log.LogDebug("Eber GetSaleItems")

        ' Loop through each line item
        For Each slCurrentSaleLine As SaleLine In Me.Sale.SaleLines

            ' Retrieve the linked product
            Dim pProduct As Product
            Dim eberProductCategory As String
            ' Checking both the cache and the key avoids a NullReferenceException or a
            ' KeyNotFoundException for products that are not in the cache.
            If (Cache.ProductsByCode IsNot Nothing AndAlso Cache.ProductsByCode.ContainsKey(slCurrentSaleLine.ProductCode)) Then

                ' Use the linked product if one exists in the cache
                pProduct = Cache.ProductsByCode(slCurrentSaleLine.ProductCode)

                ' Determine which category to pass to Eber
                Select Case Config.EberCategorySource
                    Case modEnums.EberCategorySourceEnum.ProductType : eberProductCategory = pProduct.Type
                    Case modEnums.EberCategorySourceEnum.ProductCategory : eberProductCategory = pProduct.Category
                    Case modEnums.EberCategorySourceEnum.ProductGrade : eberProductCategory = pProduct.Grade
                    ' A source value that matches none of the cases sends no category rather than
                    ' failing.
                    Case Else : eberProductCategory = Nothing
                End Select
            Else
                ' No linked product
                eberProductCategory = Nothing
            End If

            ' Add actual units sold into the pending Eber Transaction object
            lstSaleItems.Add(New Valtatia.EberApi.Models.SaleItem(
                slCurrentSaleLine.Description,
                slCurrentSaleLine.DisplayLineTotalIncTax,
                slCurrentSaleLine.Quantity,
                slCurrentSaleLine.PricePerItemIncTax,
                slCurrentSaleLine.ProductCode,
                eberProductCategory))
        Next

        Log.LogDebug("Eber GetSaleItems Done")
        Return lstSaleItems
    End Function

    ''' <summary>
    ''' Called from async methods, so it marshals to the UI thread with Invoke when needed. Invoke
    ''' is synchronous, so the label and page are both updated before the method returns.
    ''' </summary>
    Private Sub ShowCommsScreen(strMessage As String)
        Log.LogDebug("Eber ShowCommsScreen")

        ' Show comms screen
        If (InvokeRequired) Then
            Invoke(Sub()
                       lblCommsStatus.Text = strMessage
                       mpcContainer.SelectedPage = mppComms
                   End Sub)
        Else
            lblCommsStatus.Text = strMessage
            mpcContainer.SelectedPage = mppComms
        End If

        Log.LogDebug("Eber ShowCommsScreen Done")
    End Sub

    ''' <summary>
    ''' Switching to the error page also raises SelectedPageChanged, which detaches the keypad until
    ''' Retry returns to the identification page.
    ''' </summary>
    Private Sub ShowErrorScreen(strMessage As String)
        Log.LogDebug("Eber ShowErrorScreen")

        ' Show error
        If (InvokeRequired) Then
            Invoke(Sub()
                       lblErrorText.Text = strMessage
                       mpcContainer.SelectedPage = mppError
                   End Sub)
        Else
            lblErrorText.Text = strMessage
            mpcContainer.SelectedPage = mppError
        End If

        Log.LogDebug("Eber ShowErrorScreen Done")
    End Sub

    ''' <summary>
    ''' Reached only after the API call to issue points completed without an exception.
    ''' </summary>
    Private Sub ShowSuccessScreen()
        Log.LogDebug("Eber ShowSuccessScreen")

        ' Show success
        If (InvokeRequired) Then
            Invoke(Sub() mpcContainer.SelectedPage = mppSuccess)
        Else
            mpcContainer.SelectedPage = mppSuccess
        End If

        Log.LogDebug("Eber ShowSuccessScreen Done")
    End Sub

#End Region

#Region "Asynchronous Processes"

    ''' <summary>
    ''' Lets Load start IssuePointsAsync without awaiting it. Failures are handled inside
    ''' IssuePointsAsync, which catches all exceptions itself.
    ''' </summary>
    Private Async Sub StartIssuePointsWithUserInfo(uiUserInfo As Valtatia.EberApi.Models.UserInfo)
        Log.LogDebug("Eber StartIssuePointsWithUserInfo")
        Await IssuePointsAsync(uiUserInfo)
        Log.LogDebug("Eber StartIssuePointsWithUserInfo Done")
    End Sub

    ''' <summary>
    ''' Looks the customer up by e-mail alone (the third argument) and then issues points.
    ''' IssuePointsAsync catches its own errors, so these handlers mainly cover lookup failures.
    ''' Both catch blocks do the same thing: log the error and show its message.
    ''' </summary>
    Private Async Sub IdentifyCustomerByEmail(strEmail As String)
        Log.LogDebug("Eber IdentifyCustomerByEmail")
        ShowCommsScreen("Please wait, identifying customer...")

        Try
            ' Identify Eber user through e-mail address
            Dim uiUser As Valtatia.EberApi.Models.UserInfo
            Log.LogDebug("Eber IdentifyCustomerByEmail GetUserInfoAsync")
            Log.LogDebug("Eber IdentifyCustomerByEmail strEmail=" & If(strEmail, "!!!NULL!!!"))
            uiUser = Await Valtatia.EberApi.EberIntegration.GetUserInfoAsync(Nothing, Nothing, strEmail, Nothing, Nothing)

            ' Issue points
            Log.LogDebug("Eber IdentifyCustomerByEmail IssuePointsAsync")
            Await IssuePointsAsync(uiUser)

        Catch ex As Valtatia.EberApi.EberException
            Log.LogError("Error identifying Eber user by e-mail", ex)
            ShowErrorScreen(ex.Message)
        Catch ex As Exception
            Log.LogError("Error identifying Eber user by e-mail", ex)
            ShowErrorScreen(ex.Message)
        End Try
        Log.LogDebug("Eber IdentifyCustomerByEmail Done")
    End Sub

    Private Async Sub IdentifyCustomerByPhoneNo(strPhone As String, strPhoneCode As String)
        Log.LogDebug("Eber IdentifyCustomerByPhoneNo")
        ' The comms page is shown before the first Await, so it appears while the lookup is in
        ' flight.
        ShowCommsScreen("Please wait, identifying customer...")

        Try
            ' Identify Eber user through phone number
            Dim uiUser As Valtatia.EberApi.Models.UserInfo
            Log.LogDebug("Eber IdentifyCustomerByPhoneNo GetUserInfoAsync")
            Log.LogDebug("Eber IdentifyCustomerByPhoneNo strPhone=" & If(strPhone, "!!!NULL!!!"))
            Log.LogDebug("Eber IdentifyCustomerByPhoneNo strPhoneCode=" & If(strPhoneCode, "!!!NULL!!!"))
            ' The phone number and phone code go in the first two positions; every other
            ' identifier is Nothing.
            uiUser = Await Valtatia.EberApi.EberIntegration.GetUserInfoAsync(strPhone, strPhoneCode, Nothing, Nothing, Nothing)

            ' Issue points
            Log.LogDebug("Eber IdentifyCustomerByPhoneNo IssuePointsAsync")
            Await IssuePointsAsync(uiUser)

        Catch ex As Valtatia.EberApi.EberException
            Log.LogError("Error identifying Eber user by phone number", ex)
            ShowErrorScreen(ex.Message)
        Catch ex As Exception
            Log.LogError("Error identifying Eber user by phone number", ex)
            ShowErrorScreen(ex.Message)
        End Try
        Log.LogDebug("Eber IdentifyCustomerByPhoneNo Done")
    End Sub

    Private Async Sub IdentifyCustomerByQrCode(strQrCode As String)
        Log.LogDebug("Eber IdentifyCustomerByQrCode")
        ShowCommsScreen("Please wait, identifying customer...")

        Try
            ' Identify Eber user through QR code
            Dim uiUser As Valtatia.EberApi.Models.UserInfo
            Log.LogDebug("Eber IdentifyCustomerByQrCode GetUserInfoAsync")
            Log.LogDebug("Eber IdentifyCustomerByQrCode strQrCode=" & If(strQrCode, "!!!NULL!!!"))
            ' The QR code goes in the fourth position; every other identifier is Nothing.
            uiUser = Await Valtatia.EberApi.EberIntegration.GetUserInfoAsync(Nothing, Nothing, Nothing, strQrCode, Nothing)

            ' Issue points
            Log.LogDebug("Eber IdentifyCustomerByQrCode IssuePointsAsync")
            Await IssuePointsAsync(uiUser)

        Catch ex As Valtatia.EberApi.EberException
            Log.LogError("Error identifying Eber user by QR code", ex)
            ShowErrorScreen(ex.Message)
        Catch ex As Exception
            Log.LogError("Error identifying Eber user by QR code", ex)
            ShowErrorScreen(ex.Message)
        End Try
        Log.LogDebug("Eber IdentifyCustomerByQrCode Done")
    End Sub

    ''' <summary>
    ''' Issues points for the whole sale, preferring the customer's e-mail. It falls back to the
    ''' phone only when both Phone and PhoneCode are non-empty. For example, an empty Email with a
    ''' Phone but an empty PhoneCode shows the "not enough information" error and makes no API call.
    ''' The amount is Sale.TotalIncTax, the transaction number is the SaleID as text, and the item
    ''' list is the one built in Load.
    ''' </summary>
    Private Async Function IssuePointsAsync(uiUser As Valtatia.EberApi.Models.UserInfo) As Task
        Log.LogDebug("Eber IssuePointsAsync")
        ShowCommsScreen("Customer found, issuing points...")
        Log.LogDebug("Eber IssuePointsAsync uiUser is " & If(uiUser Is Nothing, "NOT SET", "set"))
        Log.LogDebug("Eber IssuePointsAsync Sale is " & If(Sale Is Nothing, "NOT SET", "set"))
        Log.LogDebug("Eber IssuePointsAsync m_lstEberSaleLines is " & If(m_lstEberSaleLines Is Nothing, "NOT SET", "set"))

        Try
            ' Send data to Eber
            If (Not String.IsNullOrEmpty(uiUser.Email)) Then
                Log.LogDebug("Eber IssuePointsAsync By e-mail")
                Log.LogDebug("Eber IssuePointsAsync IssuePointsAsync strEmail=" & If(uiUser.Email, "!!!NULL!!!"))
                Log.LogDebug("Eber IssuePointsAsync IssuePointsAsync decAmount=" & Sale.TotalIncTax)
                Log.LogDebug("Eber IssuePointsAsync IssuePointsAsync strTransactionNo=" & Sale.SaleID)
                Log.LogDebug("Eber IssuePointsAsync IssuePointsAsync strNotes=" & If(Sale.Notes, "!!!NULL!!!"))
                Log.LogDebug("Eber IssuePointsAsync IssuePointsAsync lstSaleItems=" & m_lstEberSaleLines.Count)
                Await Valtatia.EberApi.EberIntegration.IssuePointsAsync(
                    uiUser.Email,
                    Nothing,
                    Nothing,
                    Nothing,
                    Sale.TotalIncTax,
                    Nothing,
                    Sale.Notes,
                    Sale.SaleID.ToString(),
                    Nothing,
                    Nothing,
                    Nothing,
                    m_lstEberSaleLines
                )
            ElseIf (Not String.IsNullOrEmpty(uiUser.Phone) AndAlso Not String.IsNullOrEmpty(uiUser.PhoneCode)) Then
                Log.LogDebug("Eber IssuePointsAsync By phone")
                Log.LogDebug("Eber IssuePointsAsync IssuePointsAsync strPhoneNo=" & If(uiUser.Phone, "!!!NULL!!!"))
                Log.LogDebug("Eber IssuePointsAsync IssuePointsAsync strPhoneCode=" & If(uiUser.PhoneCode, "!!!NULL!!!"))
                Log.LogDebug("Eber IssuePointsAsync IssuePointsAsync decAmount=" & Sale.TotalIncTax)
                Log.LogDebug("Eber IssuePointsAsync IssuePointsAsync strTransactionNo=" & Sale.SaleID)
                Log.LogDebug("Eber IssuePointsAsync IssuePointsAsync strNotes=" & If(Sale.Notes, "!!!NULL!!!"))
                Log.LogDebug("Eber IssuePointsAsync IssuePointsAsync lstSaleItems=" & m_lstEberSaleLines.Count)
                Await Valtatia.EberApi.EberIntegration.IssuePointsAsync(
                    Nothing,
                    uiUser.Phone,
                    uiUser.PhoneCode,
                    Nothing,
                    Sale.TotalIncTax,
                    Nothing,
                    Sale.Notes,
                    Sale.SaleID.ToString(),
                    Nothing,
                    Nothing,
                    Nothing,
                    m_lstEberSaleLines
                )
            Else
                Log.LogDebug("Eber IssuePointsAsync Not enough info")
                ShowErrorScreen("The customer has not entered enough information on their account to issue points. Information required: E-mail address, or phone number.")
                ' Leaves before ShowSuccessScreen, so the error page stays up and Retry remains
                ' the way out.
                Exit Function
            End If
            Log.LogDebug("Eber IssuePointsAsync Issuing complete")
            ' Shown only after the awaited API call returns; any exception from it goes to the
            ' handlers below instead.
            ShowSuccessScreen()

        Catch ex As Valtatia.EberApi.EberException
            Log.LogError("Error issuing Eber points", ex)
            ShowErrorScreen(ex.Message)
        Catch ex As Exception
            Log.LogError("Error issuing Eber points", ex)
            ShowErrorScreen(ex.Message)
        End Try
        Log.LogDebug("Eber IssuePointsAsync Done")
    End Function

#End Region

End Class
