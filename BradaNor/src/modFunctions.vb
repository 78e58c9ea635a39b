Option Explicit On
Option Infer On

''' <summary>
''' Contains general functions for the EFTPOS library
''' </summary>
''' <remarks></remarks>
Friend Module modFunctions
    ''' <summary>
    ''' Builds a 16-character hex ID from two parts, each four bytes: the first non-loopback IPv4
    ''' address that DNS lists for this host, then the whole seconds since 1970 UTC. The time bytes
    ''' follow BitConverter's machine byte order. Two calls within the same second on one machine
    ''' return the same ID.
    ''' </summary>
    Friend Function GenerateUnique() As String

        Dim abytIP As Byte() = Nothing
        Dim abytTime As Byte()
        Dim iaAddress As System.Net.IPAddress

        'Get current time value
        abytTime = BitConverter.GetBytes(CUInt((DateTime.UtcNow - New DateTime(1970, 1, 1, 0, 0, 0)).TotalSeconds))

        'Get machine Ip4 address
        For Each iaAddress In System.Net.Dns.GetHostEntry(System.Net.Dns.GetHostName()).AddressList
            If (iaAddress.AddressFamily = Net.Sockets.AddressFamily.InterNetwork And Not System.Net.IPAddress.IsLoopback(iaAddress)) Then
                abytIP = iaAddress.GetAddressBytes()
                Exit For
            End If
        Next

        ' Throws rather than returning a shorter ID when no IPv4 address other than loopback is
        ' found.
        If (abytIP Is Nothing OrElse abytIP.Count <> 4) Then
            Throw New EftposException("Unable to generate unique ID for transaction. Machine does not have a valid IP address.")
        End If

        'Return id value
        Return String.Format("{0:X2}{1:X2}{2:X2}{3:X2}{4:X2}{5:X2}{6:X2}{7:X2}", abytIP(0), abytIP(1), abytIP(2), abytIP(3), abytTime(0), abytTime(1), abytTime(2), abytTime(3))

    End Function

    'Return the text or, if null, a null indicator
    Public Function Null(ByVal strText As String) As String

        If strText Is Nothing Then
            Return "<NULL>"
        Else
            Return strText
        End If

    End Function

End Module
