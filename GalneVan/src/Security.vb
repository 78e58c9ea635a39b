' Creates and checks time-limited authorisation strings from a shared password and a minute count.
' The minute count is hashed with SHA-1 to form a salt, and Rfc2898DeriveBytes derives a 64-byte
' key from the password with it, sent as Base64. Validate rebuilds keys for nearby minutes and
' compares them with the decoded string.
Imports System.Security.Cryptography

Public Class Security

    Private Const KEY_LENGTH As Integer = 64
    Private Const SEARCH_BACK_MINUTES As Integer = 1

    Public Shared Function GenerateAuth(dtServerTime As Date, strPassword As String) As String
        Return Convert.ToBase64String(CreateKey(GetMinutes(dtServerTime), strPassword, KEY_LENGTH))
    End Function
    Public Shared Function Validate(strAuthKey As String, strPassword As String) As Boolean
        ' Throws FormatException if the string is not valid Base64.
        Dim abytAuthKey As Byte() = Convert.FromBase64String(strAuthKey)
        Dim lngNumMinutes As Long = GetMinutes(Date.Now)
        ' With SEARCH_BACK_MINUTES at 1 this tries two counts, so a key passes only if it was made
        ' in the same or the previous minute by this machine's Date.Now.
        For intMinutes As Integer = 0 To SEARCH_BACK_MINUTES
            ' GetMinutes counts down as time passes, so earlier minutes have higher values
            Dim abytTestKey As Byte() = CreateKey(lngNumMinutes + intMinutes, strPassword, KEY_LENGTH)
            If CompareByteArrays(abytAuthKey, abytTestKey) Then Return True
        Next
        Return False
    End Function

    Private Shared Function GetMinutes(dtServerTime As Date) As Long
        ' Measured from the base date back to the given time, so later times give negative
        ' minutes: 90 seconds past the base gives -1.5, floored to -2.
        Dim ts As TimeSpan = New Date(1980, 1, 1) - dtServerTime
        Return CLng(Math.Floor(ts.TotalMinutes))
    End Function
    Private Shared Function CreateKey(lngNumMinutes As Long, strPassword As String, intKeyLength As Integer) As Byte()
        Dim abytTimeBytes As Byte() = BitConverter.GetBytes(lngNumMinutes)
        Dim ab As Byte()
        Using sha As New SHA1CryptoServiceProvider()
            ab = sha.ComputeHash(abytTimeBytes)
        End Using
        Dim abytKey As Byte()
        Using Rfc2898 As New Rfc2898DeriveBytes(strPassword, ab)
            abytKey = Rfc2898.GetBytes(intKeyLength)
        End Using
        Return abytKey
    End Function
    Private Shared Function CompareByteArrays(abytLeft As Byte(), abytRight As Byte()) As Boolean
        Dim intMax As Integer = Math.Min(abytLeft.Length, abytRight.Length)
        Dim i As Integer
        ' Starts False on a length mismatch and checks every byte without returning early.
        Dim blnAllMatch As Boolean = abytLeft.Length = abytRight.Length
        For i = 0 To intMax - 1
            blnAllMatch = blnAllMatch And abytLeft(i) = abytRight(i)
        Next
        Return blnAllMatch
    End Function

End Class
