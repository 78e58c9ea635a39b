Imports Newtonsoft.Json

Namespace Models

    ''' <summary>
    ''' One entry of a member's point history. ID is what VoidPointTransaction takes.
    ''' </summary>
    Public Class PointsTransaction

        <JsonProperty("id")>
        Public Property ID As Integer

        <JsonProperty("user_id")>
        Public Property UserID As Integer

        <JsonProperty("points")>
        Public Property Points As Integer

        <JsonProperty("transaction_no")>
        Public Property TransactionNo As String

        Public Overrides Function ToString() As String
            ' ID 7 with 25 points gives "7: 25 pts".
            Return CStr(ID) & ": " & CStr(Points) & " pts"
        End Function

    End Class

End Namespace
