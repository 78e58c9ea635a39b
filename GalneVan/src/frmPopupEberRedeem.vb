Imports Valtatia.Logging

''' <summary>
''' Redeems one of an Eber member's issued rewards at the till. The member is identified first
''' (frmPopupEberIdentify), their available rewards are listed, and the chosen one is used through
''' Eber. On OK, RewardType, RewardName and RewardValue (and RewardProduct for a product reward)
''' tell the sale screen what to add to the sale.
''' </summary>
Public Class frmPopupEberRedeem

    Public Enum RewardTypeEnum
        PercentageOffReward
        DollarOffReward
        ProductReward
    End Enum

#Region "Variables"

    Private m_uiUser As Valtatia.EberApi.Models.UserInfo

#End Region

#Region "Properties"

    Public Property RewardType As RewardTypeEnum

    Public Property RewardName As String

    ''' <summary>
    ''' The amount off for a dollar-off reward, the percentage for a percentage-off reward, and 0
    ''' for a product reward.
    ''' </summary>
    Public Property RewardValue As Decimal

    Public Property RewardProduct As Product

#End Region

#Region "Dialogue Management"

    Private Sub frmPopupEberRedeem_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Make sure that the form is visible on the current screen
        g_objDisplayManager.CheckFormBounds(Me)

        ' Configure API integration
        Valtatia.EberApi.EberIntegration.ApiKey = Config.EberApiKey
        Valtatia.EberApi.EberIntegration.BaseUrl = Config.EberBaseUrl

    End Sub

    ''' <summary>
    ''' Identification runs once this form is on screen, so that its dialog opens over it.
    ''' </summary>
    Private Sub frmPopupEberRedeem_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        Using frm As New frmPopupEberIdentify()
            If frm.ShowDialog(Me) <> DialogResult.OK Then
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
                Return
            End If
            m_uiUser = frm.UserInfo
        End Using

        LoadRewards()

    End Sub

#End Region

#Region "Controls"

    Private Sub butRewardsRedeem_Click(sender As Object, e As EventArgs) Handles butRewardsRedeem.Click
        Dim irReward = TryCast(lstRewards.SelectedItem, Valtatia.EberApi.Models.IssuedReward)
        If irReward IsNot Nothing Then
            UseReward(irReward)
        End If
    End Sub

    ''' <summary>
    ''' Each issued reward is listed by its reward's name.
    ''' </summary>
    Private Sub lstRewards_Format(sender As Object, e As ListControlConvertEventArgs) Handles lstRewards.Format
        e.Value = CType(e.ListItem, Valtatia.EberApi.Models.IssuedReward).Reward.Name
    End Sub

    Private Sub butErrorRetry_Click(sender As Object, e As EventArgs) Handles butErrorRetry.Click
        LoadRewards()
    End Sub

#End Region

#Region "Subs"

    Private Sub ShowCommsScreen(strMessage As String)
        lblCommsStatus.Text = strMessage
        mpcContainer.SelectedPage = mppComms
    End Sub

    Private Sub ShowErrorScreen(strMessage As String)
        lblErrorText.Text = strMessage
        mpcContainer.SelectedPage = mppError
    End Sub

    Private Async Sub LoadRewards()
        ShowCommsScreen("Please wait, loading rewards...")

        Try
            Dim arRewards As Valtatia.EberApi.Models.AvailableRewards = Await Valtatia.EberApi.EberIntegration.GetAvailableRewardsAsync(m_uiUser.ID)

            If arRewards.IssuedRewards.Count = 0 Then
                ShowErrorScreen(m_uiUser.DisplayName & " has no rewards to redeem.")
                Return
            End If

            lblRewardsMember.Text = m_uiUser.DisplayName
            lstRewards.Items.Clear()
            For Each irReward In arRewards.IssuedRewards
                lstRewards.Items.Add(irReward)
            Next
            lstRewards.SelectedIndex = 0
            mpcContainer.SelectedPage = mppRewards

        Catch ex As Exception
            Log.LogError("Error loading Eber rewards", ex)
            ShowErrorScreen(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The reward's kind follows what it gives: a SKU is a product reward, an amount is dollars
    ''' off, a percentage is percent off. It is used on Eber only once the till can add it, so a
    ''' product missing here leaves the reward unused.
    ''' </summary>
    Private Async Sub UseReward(irReward As Valtatia.EberApi.Models.IssuedReward)
        Dim rwd As Valtatia.EberApi.Models.Reward = irReward.Reward

        If Not String.IsNullOrEmpty(rwd.RedeemSKU) Then
            Me.RewardProduct = Cache.GetProductByCode(rwd.RedeemSKU)
            If Me.RewardProduct Is Nothing Then
                ShowErrorScreen("The reward product " & rwd.RedeemSKU & " was not found in the product database.")
                Return
            End If
            Me.RewardType = RewardTypeEnum.ProductReward
            Me.RewardValue = 0D
        ElseIf rwd.RedeemAmount.HasValue Then
            Me.RewardType = RewardTypeEnum.DollarOffReward
            Me.RewardValue = rwd.RedeemAmount.Value
        ElseIf rwd.RedeemPercentage.HasValue Then
            Me.RewardType = RewardTypeEnum.PercentageOffReward
            Me.RewardValue = rwd.RedeemPercentage.Value
        Else
            ShowErrorScreen("This reward can not be redeemed at the till.")
            Return
        End If
        Me.RewardName = rwd.Name

        ShowCommsScreen("Please wait, redeeming reward...")

        Try
            Await Valtatia.EberApi.EberIntegration.UseIssuedRewardAsync(irReward.ID, irReward.Hash, Nothing, Nothing)
            Log.LogInfo("Eber reward redeemed: " & irReward.ToString() & " for " & m_uiUser.ToString())
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            Log.LogError("Error redeeming Eber reward", ex)
            ShowErrorScreen(ex.Message)
        End Try
    End Sub

#End Region

End Class
