' Sends HTTP requests to a JSON web service and returns the numeric status code with the UTF-8
' decoded response body as a WebServiceResult. SendRequest writes a body for the given method,
' while SendGetRequest puts its parameters in the query string and sends no body. Both return HTTP
' error responses as ordinary results, so callers can read the service's error payload, and let
' any other network failure propagate. ReadStream drains the response stream for both.
Imports System.IO
Imports System.Net
Imports System.Text

Friend Class WebRequestor

    ''' <summary>
    ''' The endpoint is resolved relative to the base URI, so a base path /api/ with endpoint v1/x
    ''' yields /api/v1/x, whereas a base /api without the trailing slash yields /v1/x.
    ''' </summary>
    Public Shared Function SendRequest(strBaseUri As String, strEndpoint As String, strMethod As String, strBody As String, Optional intTimeout As Integer? = Nothing) As WebServiceResult
        ' Set up a new web request
        Dim hrqRequest As HttpWebRequest = DirectCast(WebRequest.Create(New Uri((New Uri(strBaseUri)), New Uri(strEndpoint, UriKind.Relative))), HttpWebRequest)
        hrqRequest.Method = strMethod
        hrqRequest.UserAgent = "Loyalty app API/" & My.Application.Info.Version.ToString(2)
        hrqRequest.ContentType = "application/json"
        hrqRequest.Accept = "application/json"
        hrqRequest.Headers.Add("Accept-Charset", "utf-8")
        ' Timeout is in milliseconds; without a value the HttpWebRequest default applies.
        If intTimeout.HasValue Then
            hrqRequest.Timeout = intTimeout.Value
        End If

        ' The same encoder, without byte-order mark, encodes the request body and later decodes
        ' the response.
        Dim enc As UTF8Encoding = New UTF8Encoding(False)

        ' Encode the request body as UTF8
        Dim abPostBody As Byte() = enc.GetBytes(strBody)

        Dim abResponseBody As Byte()
        Dim intStatusCode As Integer

        ' Write the request body
        Using sRequest As Stream = hrqRequest.GetRequestStream()
            sRequest.Write(abPostBody, 0, abPostBody.Length)
        End Using

        ' Only the response read is guarded, so failures while connecting or writing the request
        ' body propagate unchanged.
        Try
            ' Read the web response
            Dim wrResult As WebResponse = hrqRequest.GetResponse()
            intStatusCode = DirectCast(wrResult, HttpWebResponse).StatusCode
            Using sResponse As Stream = wrResult.GetResponseStream()
                abResponseBody = ReadStream(sResponse)
            End Using
        Catch wex As WebException
            ' A protocol error means the server answered with an error status such as 400 or 500;
            ' its body is still read and returned, while timeouts and connection failures are
            ' rethrown with their stack trace.
            If wex.Status = WebExceptionStatus.ProtocolError Then
                intStatusCode = DirectCast(wex.Response, HttpWebResponse).StatusCode
                Using sResponse As Stream = wex.Response.GetResponseStream()
                    abResponseBody = ReadStream(sResponse)
                End Using
            Else
                Throw
            End If
        End Try

        Return New WebServiceResult(intStatusCode, enc.GetString(abResponseBody))
    End Function

    Public Shared Function SendGetRequest(strBaseUri As String, strEndpoint As String, dicParameters As Dictionary(Of String, String), Optional intTimeout As Integer? = Nothing) As WebServiceResult
        ' Serialize the input data as parameters
        Dim lstPostData As List(Of String) = New List(Of String)()
        Dim uriRequest As Uri
        ' Keys and values are escaped separately, so a pair a / x&y becomes a=x%26y, and an empty
        ' dictionary adds no question mark.
        If dicParameters.Count > 0 Then
            For Each kvpPair As KeyValuePair(Of String, String) In dicParameters
                lstPostData.Add(Uri.EscapeDataString(kvpPair.Key) & "=" & Uri.EscapeDataString(kvpPair.Value))
            Next
            uriRequest = New Uri(New Uri(strBaseUri), New Uri(strEndpoint & "?" & String.Join("&", lstPostData.ToArray()), UriKind.Relative))
        Else
            uriRequest = New Uri(New Uri(strBaseUri), New Uri(strEndpoint, UriKind.Relative))
        End If

        ' Set up a new web request
        Dim hrqRequest As HttpWebRequest = DirectCast(WebRequest.Create(uriRequest), HttpWebRequest)
        hrqRequest.Method = "GET"
        hrqRequest.UserAgent = "Loyalty app API/" & My.Application.Info.Version.ToString(2)
        hrqRequest.ContentType = "application/json"
        hrqRequest.Accept = "application/json"
        hrqRequest.Headers.Add("Accept-Charset", "utf-8")
        If intTimeout.HasValue Then
            hrqRequest.Timeout = intTimeout.Value
        End If

        Dim abResponseBody As Byte()
        Dim intStatusCode As Integer

        Try
            ' Read the web response
            Dim wrResult As WebResponse = hrqRequest.GetResponse()
            intStatusCode = DirectCast(wrResult, HttpWebResponse).StatusCode
            Using sResponse As Stream = wrResult.GetResponseStream()
                abResponseBody = ReadStream(sResponse)
            End Using
        Catch wex As WebException
            ' Error statuses are returned as in SendRequest rather than thrown.
            If wex.Status = WebExceptionStatus.ProtocolError Then
                intStatusCode = DirectCast(wex.Response, HttpWebResponse).StatusCode
                Using sResponse As Stream = wex.Response.GetResponseStream()
                    abResponseBody = ReadStream(sResponse)
                End Using
            Else
                Throw
            End If
        End Try

        ' Import the received data.
        Dim enc As UTF8Encoding = New UTF8Encoding(False)
        Return New WebServiceResult(intStatusCode, enc.GetString(abResponseBody))
    End Function

    ''' <summary>
    ''' Copies the stream in 256-byte chunks until Read returns 0; an empty body yields an empty
    ''' array, which decodes to an empty string.
    ''' </summary>
    Private Shared Function ReadStream(sSource As Stream) As Byte()
        ' Create a 256 bytes large buffer
        Dim abBuffer As Byte() = New Byte(255) {}
        Dim intBytesRead As Integer

        ' Read the bytes into a MemoryStream and convert to Byte()
        Using msTarget As MemoryStream = New MemoryStream()
            Do
                intBytesRead = sSource.Read(abBuffer, 0, abBuffer.Length)
                msTarget.Write(abBuffer, 0, intBytesRead)
            Loop While intBytesRead <> 0
            Return msTarget.ToArray()
        End Using
    End Function

    Public Class WebServiceResult
        Public StatusCode As Integer
        Public Result As String

        Public Sub New(intStatusCode As Integer, strResult As String)
            StatusCode = intStatusCode
            Result = strResult
        End Sub

    End Class

End Class
