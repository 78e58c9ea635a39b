' Holds a member's profile and their point balances, mapped from snake_case JSON keys through
' JsonProperty attributes. UserInfo carries contact, birth-date and address fields and a list of
' UserPoints entries. The birth date is split into three nullable integers, and the address is
' spread over several string fields. Each class overrides ToString with a short "id: label" text.
Imports Newtonsoft.Json

Namespace Models

    Public Class UserInfo

        <JsonProperty("id")>
        Public Property ID As Integer

        <JsonProperty("first_name")>
        Public Property FirstName As String

        <JsonProperty("last_name")>
        Public Property LastName As String

        <JsonProperty("email")>
        Public Property Email As String

        <JsonProperty("display_name")>
        Public Property DisplayName As String

        ''' <summary>
        ''' Both dates are non-nullable: an absent key leaves Date.MinValue, while a JSON null makes
        ''' Newtonsoft.Json throw.
        ''' </summary>
        <JsonProperty("created_at")>
        Public Property CreatedAt As Date

        <JsonProperty("updated_at")>
        Public Property UpdatedAt As Date

        <JsonProperty("country")>
        Public Property Country As String

        <JsonProperty("phone")>
        Public Property Phone As String

        ''' <summary>
        ''' Year, month and day are nullable each on its own, so the code accepts a partial birth
        ''' date such as month and day without year.
        ''' </summary>
        <JsonProperty("birth_year")>
        Public Property BirthYear As Integer?

        <JsonProperty("birth_month")>
        Public Property BirthMonth As Integer?

        <JsonProperty("birth_day")>
        Public Property BirthDay As Integer?

        <JsonProperty("phone_code")>
        Public Property PhoneCode As String

        <JsonProperty("phone_format")>
        Public Property PhoneFormat As String

        <JsonProperty("business_id")>
        Public Property BusinessID As Integer

        <JsonProperty("address")>
        Public Property Address As String

        <JsonProperty("city")>
        Public Property City As String

        <JsonProperty("state")>
        Public Property State As String

        <JsonProperty("postal_code")>
        Public Property PostalCode As String

        <JsonProperty("nationality")>
        Public Property Nationality As String

        ''' <summary>
        ''' These three property names differ from their JSON keys. Renaming a property is harmless,
        ''' but changing an attribute string breaks the mapping.
        ''' </summary>
        <JsonProperty("unit")>
        Public Property AddressUnit As String

        <JsonProperty("block")>
        Public Property AddressBlock As String

        <JsonProperty("floor")>
        Public Property AddressFloor As String

        <JsonProperty("external_member_id")>
        Public Property ExternalMemberID As String

        ''' <summary>
        ''' No initializer, so this is Nothing when "points" is absent. It is a list here, while
        ''' UserPoints.Points is a single integer.
        ''' </summary>
        <JsonProperty("points")>
        Public Property Points As List(Of UserPoints)

        Public Overrides Function ToString() As String
            ' Only Nothing falls through to the name branch. An empty DisplayName gives "3: ".
            ' With no display name, FirstName "Ann" and no LastName, the result is "3: Ann null".
            If DisplayName IsNot Nothing Then
                Return CStr(ID) & ": " & (If(DisplayName, "null"))
            Else
                Return CStr(ID) & ": " & (If(FirstName, "null")) & " " & (If(LastName, "null"))
            End If
        End Function

    End Class

    ''' <summary>
    ''' One balance record. It carries its own UserID and BusinessID alongside the counters.
    ''' </summary>
    Public Class UserPoints

        <JsonProperty("id")>
        Public Property ID As Integer

        <JsonProperty("user_id")>
        Public Property UserID As Integer

        <JsonProperty("business_id")>
        Public Property BusinessID As Integer

        <JsonProperty("points")>
        Public Property Points As Integer

        <JsonProperty("num_visits")>
        Public Property NumVisits As Integer

        <JsonProperty("num_claimed_rewards")>
        Public Property NumClaimedRewards As Integer

        Public Overrides Function ToString() As String
            ' For example, ID 8 with 120 points gives "8: 120 pts".
            Return CStr(ID) & ": " & CStr(Points) & " pts"
        End Function

    End Class

End Namespace
