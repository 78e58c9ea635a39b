' Plain data classes that Newtonsoft.Json fills from JSON, each property bound to a snake_case key
' by its JsonProperty attribute. Deserialized data forms a nested tree: AvailableRewards holds
' IssuedReward entries, each IssuedReward wraps one Reward, and each Reward holds its RewardPhoto
' list. The ToString overrides give short "id: name" labels and print "null" where the name or
' nested object is missing.
Imports Newtonsoft.Json

Namespace Models

    Public Class Reward

        <JsonProperty("id")>
        Public Property ID As Integer

        <JsonProperty("name")>
        Public Property Name As String

        <JsonProperty("description")>
        Public Property Description As String

        <JsonProperty("type")>
        Public Property Type As String

        <JsonProperty("pos_redeem_method")>
        Public Property RedeemMethod As String

        ''' <summary>
        ''' Both are nullable, so a missing or null JSON value stays Nothing instead of turning into
        ''' 0.
        ''' </summary>
        <JsonProperty("pos_redeem_amount")>
        Public Property RedeemAmount As Decimal?

        <JsonProperty("pos_redeem_percentage")>
        Public Property RedeemPercentage As Decimal?

        <JsonProperty("pos_redeem_sku")>
        Public Property RedeemSKU As String

        ''' <summary>
        ''' Get-only with an initializer, so Newtonsoft.Json adds the parsed photos into this
        ''' existing list, and the list is not Nothing even when "photos" is absent.
        ''' </summary>
        <JsonProperty("photos")>
        Public ReadOnly Property Photos As New List(Of RewardPhoto)

        Public Overrides Function ToString() As String
            ' For example, ID 5 with no name gives "5: null".
            Return CStr(ID) & ": " & (If(Name, "null"))
        End Function

    End Class

    Public Class RewardPhoto

        <JsonProperty("id")>
        Public Property ID As Integer

        <JsonProperty("file_name")>
        Public Property FileName As String

        <JsonProperty("file_ext")>
        Public Property FileExtension As String

        <JsonProperty("imageable_type")>
        Public Property ImageableType As String

        <JsonProperty("imageable_sub_type")>
        Public Property ImageableSubType As String

        <JsonProperty("imageable_id")>
        Public Property ImageableID As Integer

        <JsonProperty("height_ratio")>
        Public Property HeightRatio As Double

        Public Overrides Function ToString() As String
            Return CStr(ID) & ": " & (If(FileName, "null"))
        End Function

    End Class

    ''' <summary>
    ''' A reward that a member holds, ready to be used at the till. Hash is the code the member
    ''' shows; Reward says what it is worth.
    ''' </summary>
    Public Class IssuedReward

        <JsonProperty("id")>
        Public Property ID As Integer

        <JsonProperty("hash")>
        Public Property Hash As String

        <JsonProperty("reward")>
        Public Property Reward As Reward

        Public Overrides Function ToString() As String
            ' Chains into Reward.ToString, so ID 12 holding reward 5 named "Coffee" gives "12: 5:
            ' Coffee".
            Return CStr(ID) & ": " & If(Reward IsNot Nothing, Reward.ToString(), "null")
        End Function

    End Class

    Public Class AvailableRewards

        ''' <summary>
        ''' Same get-only list pattern as Reward.Photos: it starts empty and deserialized items are
        ''' added into it.
        ''' </summary>
        <JsonProperty("issued_rewards")>
        Public ReadOnly Property IssuedRewards As New List(Of IssuedReward)

    End Class

End Namespace
