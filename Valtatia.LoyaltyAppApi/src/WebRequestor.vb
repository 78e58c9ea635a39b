' Sends JSON requests to a web service over HttpWebRequest and turns the replies into typed
' results or exceptions. Each public method follows the same path: GetUri builds the address from
' a base, an endpoint and optional query parameters; the method sets JSON headers and an optional
' timeout; for POST, PUT and DELETE it serializes the body with the shared settings and writes it;
' then it reads the reply bytes. A non-2xx reply raises a WebException, which is caught so that
' the status and body can still be read. HandleErrors then turns 4xx and 5xx replies into
' exceptions before anything is deserialized. The NoCheck variants skip HandleErrors and return
' the raw text. The async variants add AbortAfterTimeout and read success bodies with
' ReadStreamAsync.
Imports System.Threading.Tasks
Imports System.Net
Imports System.IO
Imports Newtonsoft.Json

Friend Class WebRequestor
    ''' <summary>
    ''' Both fields are shared by every request. The UTF-8 encoding serializes each request body and
    ''' decodes each reply, so both sides use one character set. Formatting.None makes the JSON
    ''' compact, with no indentation or line breaks.
    ''' </summary>
    Private Shared ReadOnly ms_eEncoding As System.Text.Encoding = New System.Text.UTF8Encoding(False), ms_jssSettings As New JsonSerializerSettings With {
        .Formatting = Formatting.None
    }

    ''' <summary>
    ''' Holds the status code and the undecoded reply text, so the caller can judge the outcome
    ''' itself. Only the NoCheck methods return it.
    ''' </summary>
    Public Class WebServiceResult
        Public StatusCode As Integer, Result As String

        Public Sub New(intStatusCode As Integer, strResponse As String)
            StatusCode = intStatusCode
            Result = strResponse
        End Sub
    End Class

    ''' <summary>
    ''' Typed result. The reply text is not kept, only the object parsed from it.
    ''' </summary>
    Public Class WebServiceResult(Of Tresult)
        Public StatusCode As Integer, Result As Tresult

        Public Sub New(intStatusCode As Integer, strResponse As String)
            StatusCode = intStatusCode
            ' Parsing happens inside the constructor. Malformed JSON therefore fails here, when
            ' the result is built, after HandleErrors has already accepted the status code.
            Result = JsonConvert.DeserializeObject(Of Tresult)(strResponse)
        End Sub
    End Class

    ''' <summary>
    ''' Blocking GET. It returns the parsed body for any status that HandleErrors lets through. On a
    ''' 4xx or 5xx reply it throws instead of returning.
    ''' </summary>
    Public Shared Function ProcessGet(Of Tresponse)(strBaseUri As String, strEndpoint As String, Optional dicParameters As Dictionary(Of String, String) = Nothing, Optional intTimeout? As Integer = Nothing) As WebServiceResult(Of Tresponse)
        Dim wrqRequest As HttpWebRequest = HttpWebRequest.CreateHttp(GetUri(strBaseUri, strEndpoint, dicParameters)), bytResponse As Byte(), intResponseCode As Integer

        wrqRequest.Method = "GET"
        wrqRequest.UserAgent = "Loyalty app API/" & My.Application.Info.Version.ToString(2)
        wrqRequest.ContentType = "application/json"
        wrqRequest.Accept = "application/json"
        wrqRequest.Headers.Add("Accept-Charset", "utf-8")
        ' Timeout is in milliseconds and governs the blocking GetRequestStream and GetResponse
        ' calls. Without a value, the HttpWebRequest default applies.
        If intTimeout.HasValue Then
            wrqRequest.Timeout = intTimeout.Value
        End If

        Try
            ' GetResponse throws WebException for non-2xx statuses, so this line is reached only
            ' on success.
            Dim wrsResponse As WebResponse = wrqRequest.GetResponse
            intResponseCode = CType(CType(wrsResponse, HttpWebResponse).StatusCode, Integer)

            Using sData As Stream = wrsResponse.GetResponseStream()
                bytResponse = ReadStream(sData)
            End Using

        Catch wexException As WebException
            'If WebException was triggered as a result of incorrect HTTP status code (meaning:  other than 2xx), handle that error as usual. For any other error, rethrow WebException.
            If wexException.Status = WebExceptionStatus.ProtocolError Then
                ' With ProtocolError the server did answer, and the exception's Response carries
                ' its status and body. Reading them here lets error replies go through
                ' HandleErrors like any other reply.
                intResponseCode = CType(CType(wexException.Response, HttpWebResponse).StatusCode, Integer)
                Using sData As Stream = wexException.Response.GetResponseStream()
                    bytResponse = ReadStream(sData)
                End Using
            Else
                ' Other failures have no reply to read, such as DNS failure, refused connection or
                ' timeout. They propagate unchanged to the caller.
                Throw
            End If
        End Try

        ' HandleErrors must run before the result is built. Otherwise an error body would be
        ' parsed as Tresponse instead of being raised as an exception.
        HandleErrors(intResponseCode, bytResponse)
        Return New WebServiceResult(Of Tresponse)(intResponseCode, ms_eEncoding.GetString(bytResponse))
    End Function

    ''' <summary>
    ''' Blocking POST. It serializes objBody to JSON and returns the reply parsed as Tresponse once
    ''' HandleErrors has accepted the status.
    ''' </summary>
    Public Shared Function ProcessPost(Of Tresponse)(strBaseUri As String, strEndpoint As String, objBody As Object, Optional dicParameters As Dictionary(Of String, String) = Nothing, Optional intTimeout? As Integer = Nothing) As WebServiceResult(Of Tresponse)
        Dim wrqRequest As HttpWebRequest = WebRequest.Create(GetUri(strBaseUri, strEndpoint, dicParameters)), bytRequest As Byte(), bytResponse As Byte(), intResponseCode As Integer

        wrqRequest.Method = "POST"
        wrqRequest.UserAgent = "Loyalty app API/" & My.Application.Info.Version.ToString(2)
        wrqRequest.ContentType = "application/json"
        wrqRequest.Accept = "application/json"
        wrqRequest.Headers.Add("Accept-Charset", "utf-8")

        If intTimeout.HasValue Then
            wrqRequest.Timeout = intTimeout.Value
        End If

        ' The body is encoded once, up front, so its byte length is known when it is written.
        bytRequest = ms_eEncoding.GetBytes(JsonConvert.SerializeObject(objBody, ms_jssSettings))

        ' All headers must be set before GetRequestStream, since HttpWebRequest rejects header
        ' changes after that point. Closing the stream through Using finishes the body before
        ' GetResponse asks for the reply.
        Using sData As Stream = wrqRequest.GetRequestStream()
            sData.Write(bytRequest, 0, bytRequest.Length)
        End Using

        Try
            Dim wrsResponse As WebResponse = wrqRequest.GetResponse
            intResponseCode = CType(CType(wrsResponse, HttpWebResponse).StatusCode, Integer)

            Using sData As Stream = wrsResponse.GetResponseStream()
                bytResponse = ReadStream(sData)
            End Using

        Catch wexException As WebException
            'If WebException was triggered as a result of incorrect HTTP status code (meaning:  other than 2xx), handle that error as usual. For any other error, rethrow WebException.
            If wexException.Status = WebExceptionStatus.ProtocolError Then
                intResponseCode = CType(CType(wexException.Response, HttpWebResponse).StatusCode, Integer)
                Using sData As Stream = wexException.Response.GetResponseStream()
                    bytResponse = ReadStream(sData)
                End Using
            Else
                Throw
            End If
        End Try

        HandleErrors(intResponseCode, bytResponse)
        Return New WebServiceResult(Of Tresponse)(intResponseCode, ms_eEncoding.GetString(bytResponse))
    End Function

    ''' <summary>
    ''' Like ProcessPost, except the body is returned as raw text instead of being deserialized into
    ''' a type, and the status is left for the caller to check.
    ''' </summary>
    Public Shared Function ProcessPostNoCheck(strBaseUri As String, strEndpoint As String, objBody As Object, Optional dicParameters As Dictionary(Of String, String) = Nothing, Optional intTimeout? As Integer = Nothing) As WebServiceResult
        ' Same request steps as ProcessPost. On a ProtocolError it keeps the status and body
        ' without calling HandleErrors, so 4xx and 5xx replies come back as results rather than
        ' exceptions.
        Dim wrqRequest As HttpWebRequest = WebRequest.Create(GetUri(strBaseUri, strEndpoint, dicParameters)), bytRequest As Byte(), bytResponse As Byte(), intResponseCode As Integer

        wrqRequest.Method = "POST"
        wrqRequest.UserAgent = "Loyalty app API/" & My.Application.Info.Version.ToString(2)
        wrqRequest.ContentType = "application/json"
        wrqRequest.Accept = "application/json"
        wrqRequest.Headers.Add("Accept-Charset", "utf-8")

        If intTimeout.HasValue Then
            wrqRequest.Timeout = intTimeout.Value
        End If

        bytRequest = ms_eEncoding.GetBytes(JsonConvert.SerializeObject(objBody, ms_jssSettings))

        Using sData As Stream = wrqRequest.GetRequestStream()
            sData.Write(bytRequest, 0, bytRequest.Length)
        End Using

        Try
            Dim wrsResponse As WebResponse = wrqRequest.GetResponse
            intResponseCode = CType(CType(wrsResponse, HttpWebResponse).StatusCode, Integer)

            Using sData As Stream = wrsResponse.GetResponseStream()
                bytResponse = ReadStream(sData)
            End Using

        Catch wexException As WebException
            'If WebException was triggered as a result of incorrect HTTP status code (meaning:  other than 2xx), handle that error as usual. For any other error, rethrow WebException.
            If wexException.Status = WebExceptionStatus.ProtocolError Then
                intResponseCode = CType(CType(wexException.Response, HttpWebResponse).StatusCode, Integer)
                Using sData As Stream = wexException.Response.GetResponseStream()
                    bytResponse = ReadStream(sData)
                End Using
            Else
                Throw
            End If
        End Try

        ' The reply is returned undecoded and unchecked. The caller must inspect StatusCode and
        ' parse Result, even when the code is 400 or 500.
        Return New WebServiceResult(intResponseCode, ms_eEncoding.GetString(bytResponse))
    End Function

    ''' <summary>
    ''' Blocking PUT with the same body, header, error and parsing steps as ProcessPost. Only the
    ''' HTTP method differs.
    ''' </summary>
    Public Shared Function ProcessPut(Of Tresponse)(strBaseUri As String, strEndpoint As String, objBody As Object, Optional dicParameters As Dictionary(Of String, String) = Nothing, Optional intTimeout? As Integer = Nothing) As WebServiceResult(Of Tresponse)
        Dim wrqRequest As HttpWebRequest = WebRequest.Create(GetUri(strBaseUri, strEndpoint, dicParameters)), bytRequest As Byte(), bytResponse As Byte(), intResponseCode As Integer

        wrqRequest.Method = "PUT"
        wrqRequest.UserAgent = "Loyalty app API/" & My.Application.Info.Version.ToString(2)
        wrqRequest.ContentType = "application/json"
        wrqRequest.Accept = "application/json"
        wrqRequest.Headers.Add("Accept-Charset", "utf-8")

        If intTimeout.HasValue Then
            wrqRequest.Timeout = intTimeout.Value
        End If

        bytRequest = ms_eEncoding.GetBytes(JsonConvert.SerializeObject(objBody, ms_jssSettings))

        Using sData As Stream = wrqRequest.GetRequestStream()
            sData.Write(bytRequest, 0, bytRequest.Length)
        End Using

        Try
            Dim wrsResponse As WebResponse = wrqRequest.GetResponse
            intResponseCode = CType(CType(wrsResponse, HttpWebResponse).StatusCode, Integer)

            Using sData As Stream = wrsResponse.GetResponseStream()
                bytResponse = ReadStream(sData)
            End Using

        Catch wexException As WebException
            'If WebException was triggered as a result of incorrect HTTP status code (meaning:  other than 2xx), handle that error as usual. For any other error, rethrow WebException.
            If wexException.Status = WebExceptionStatus.ProtocolError Then
                intResponseCode = CType(CType(wexException.Response, HttpWebResponse).StatusCode, Integer)
                Using sData As Stream = wexException.Response.GetResponseStream()
                    bytResponse = ReadStream(sData)
                End Using
            Else
                Throw
            End If
        End Try

        HandleErrors(intResponseCode, bytResponse)
        Return New WebServiceResult(Of Tresponse)(intResponseCode, ms_eEncoding.GetString(bytResponse))
    End Function

    ''' <summary>
    ''' Blocking DELETE that returns nothing. The body is optional, and the reply body is read only
    ''' to feed HandleErrors.
    ''' </summary>
    Public Shared Sub ProcessDelete(strBaseUri As String, strEndpoint As String, objBody As Object, Optional dicParameters As Dictionary(Of String, String) = Nothing, Optional intTimeout? As Integer = Nothing)
        Dim wrqRequest As HttpWebRequest = WebRequest.Create(GetUri(strBaseUri, strEndpoint, dicParameters)), bytRequest As Byte(), bytResponse As Byte(), intResponseCode As Integer

        wrqRequest.Method = "DELETE"
        wrqRequest.UserAgent = "Loyalty app API/" & My.Application.Info.Version.ToString(2)
        wrqRequest.ContentType = "application/json"
        wrqRequest.Accept = "application/json"
        wrqRequest.Headers.Add("Accept-Charset", "utf-8")

        If intTimeout.HasValue Then
            wrqRequest.Timeout = intTimeout.Value
        End If

        ' With Nothing as objBody, GetRequestStream is never called and the request goes out with
        ' no content.
        If objBody IsNot Nothing Then
            bytRequest = ms_eEncoding.GetBytes(JsonConvert.SerializeObject(objBody, ms_jssSettings))

            Using sData As Stream = wrqRequest.GetRequestStream()
                sData.Write(bytRequest, 0, bytRequest.Length)
            End Using
        End If

        Try
            Dim wrsResponse As WebResponse = wrqRequest.GetResponse
            intResponseCode = CType(CType(wrsResponse, HttpWebResponse).StatusCode, Integer)

            Using sData As Stream = wrsResponse.GetResponseStream()
                bytResponse = ReadStream(sData)
            End Using

        Catch wexException As WebException
            'If WebException was triggered as a result of incorrect HTTP status code (meaning:  other than 2xx), handle that error as usual. For any other error, rethrow WebException.
            If wexException.Status = WebExceptionStatus.ProtocolError Then
                intResponseCode = CType(CType(wexException.Response, HttpWebResponse).StatusCode, Integer)
                Using sData As Stream = wexException.Response.GetResponseStream()
                    bytResponse = ReadStream(sData)
                End Using
            Else
                Throw
            End If
        End Try

        ' This is the method's only visible outcome. A 4xx or 5xx reply throws, and any other
        ' status returns silently.
        HandleErrors(intResponseCode, bytResponse)
    End Sub

    ''' <summary>
    ''' Maps error statuses to exceptions, using the reply body when it parses as JSON. Statuses
    ''' outside 400–599 return without effect, so 1xx and 3xx are treated like success.
    ''' </summary>
    Private Shared Sub HandleErrors(intResponseCode As Integer, abytResponse As Byte())
        ' Example: a 404 passes both bounds of this range, so the body is parsed as CallResult. A
        ' 503 fails the first test and is handled by the 5xx branch below.
        If intResponseCode >= 400 AndAlso intResponseCode < 500 Then
            Dim crCallResult As CallResult
            Try
                ' Parsing uses the shared settings. Any parse failure is replaced by a generic
                ' exception, so the caller still learns the status code, e.g. "Web service
                ' returned error: HTTP/404".
                crCallResult = JsonConvert.DeserializeObject(Of CallResult)(ms_eEncoding.GetString(abytResponse), ms_jssSettings)
            Catch ex As Exception
                'If response couldn't be deserialized, throw basic exception containing just the HTTP code of the error.
                Throw New Exception("Web service returned error: HTTP/" & intResponseCode)
            End Try
            ' Thrown outside the Try, so this LoyaltyException is not caught by the generic
            ' parse-failure handler above.
            Throw New LoyaltyException(crCallResult)
        ElseIf intResponseCode >= 500 And intResponseCode < 600 Then
            Dim ceCallError As CallError
            Try
                ceCallError = JsonConvert.DeserializeObject(Of CallError)(ms_eEncoding.GetString(abytResponse), ms_jssSettings)
            Catch ex As Exception
                'If response couldn't be deserialized, throw basic exception containing just the HTTP code of the error.
                Throw New Exception("Web service returned error: HTTP/" & intResponseCode)
            End Try
            ' As in the 4xx branch, the exception wraps the parsed payload. Only a body that
            ' cannot be parsed falls back to the generic message.
            Throw New LoyaltyException(ceCallError)
        End If 'Documentation states that call could return any other HTTP code, but it is not specified which ones and for what reasons so I'll treat them as success for now.
    End Sub

    Private Shared Function GetUri(strBaseUri As String, strEndpoint As String, dicParameters As Dictionary(Of String, String)) As Uri
        Dim lstSegments As New List(Of String)
        ' A missing or empty dictionary yields no "?", so the endpoint is used exactly as given.
        If dicParameters IsNot Nothing AndAlso dicParameters.Count > 0 Then
            For Each kvpParameter In dicParameters
                ' Keys and values are percent-encoded separately, so separators inside them cannot
                ' break the query. For instance, {"name", "a b&c"} becomes "name=a%20b%26c".
                lstSegments.Add(Uri.EscapeDataString(kvpParameter.Key) & "=" & Uri.EscapeDataString(kvpParameter.Value))
            Next
            ' The pairs are joined with "&" in the dictionary's enumeration order. The result is
            ' appended to the endpoint before resolution, e.g. "members?name=a%20b%26c&page=2".
            Return New Uri(New Uri(strBaseUri), New Uri((strEndpoint & "?" & String.Join("&", lstSegments.ToArray())), UriKind.Relative))
        Else
            ' Creating the relative Uri throws UriFormatException if strEndpoint is an absolute
            ' URI. The same applies in the branch above.
            Return New Uri(New Uri(strBaseUri), New Uri(strEndpoint, UriKind.Relative))
        End If
    End Function

    ''' <summary>
    ''' Copies a stream to a byte array in 256-byte chunks, until the source reports end of stream.
    ''' An empty reply gives a zero-length array, which later decodes to an empty string.
    ''' </summary>
    Private Shared Function ReadStream(sSource As Stream) As Byte()
        Dim abytBuffer As Byte() = New Byte(255) {}, msDestination As MemoryStream, intLength As Integer
        msDestination = New MemoryStream()
        Try
            Do
                ' Read may return fewer than 256 bytes before the end. Only intLength bytes are
                ' copied each time, so short reads are safe.
                intLength = sSource.Read(abytBuffer, 0, abytBuffer.Length)
                msDestination.Write(abytBuffer, 0, intLength)
            Loop Until intLength = Nothing
            ' ToArray copies the data out before the Finally block disposes the MemoryStream.
            Return msDestination.ToArray()
        Finally
            If msDestination IsNot Nothing Then
                msDestination.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Async GET with the same header, error and parsing steps as ProcessGet. The timeout is
    ''' enforced by aborting the request, not by Timeout alone.
    ''' </summary>
    Public Shared Async Function ProcessGetAsync(Of Tresponse)(strBaseUri As String, strEndpoint As String, Optional dicParameters As Dictionary(Of String, String) = Nothing, Optional intTimeout? As Integer = Nothing) As Task(Of WebServiceResult(Of Tresponse))
        Dim wrqRequest As HttpWebRequest = HttpWebRequest.CreateHttp(GetUri(strBaseUri, strEndpoint, dicParameters)), bytResponse As Byte(), intResponseCode As Integer

        wrqRequest.Method = "GET"
        wrqRequest.UserAgent = "Loyalty app API/" & My.Application.Info.Version.ToString(2)
        wrqRequest.ContentType = "application/json"
        wrqRequest.Accept = "application/json"
        wrqRequest.Headers.Add("Accept-Charset", "utf-8")
        If intTimeout.HasValue Then
            wrqRequest.Timeout = intTimeout.Value
            ' Sets a timer that aborts the request when it fires. The pending await then fails
            ' with a WebException that is not a ProtocolError, so the catch below rethrows it.
            AbortAfterTimeout(wrqRequest, intTimeout.Value)
        End If

        Try
            ' Awaiting keeps the calling thread free while the request is in flight. Non-2xx
            ' statuses still surface as a WebException, as in the blocking version.
            Dim wrsResponse As WebResponse = Await wrqRequest.GetResponseAsync()
            intResponseCode = CType(CType(wrsResponse, HttpWebResponse).StatusCode, Integer)

            Using sData As Stream = wrsResponse.GetResponseStream()
                bytResponse = Await ReadStreamAsync(sData)
            End Using

        Catch wexException As WebException
            'If WebException was triggered as a result of incorrect HTTP status code (meaning:  other than 2xx), handle that error as usual. For any other error, rethrow WebException.
            If wexException.Status = WebExceptionStatus.ProtocolError Then
                intResponseCode = CType(CType(wexException.Response, HttpWebResponse).StatusCode, Integer)
                Using sData As Stream = wexException.Response.GetResponseStream()
                    ' The error body is read with the blocking ReadStream, while success bodies
                    ' use ReadStreamAsync.
                    bytResponse = ReadStream(sData)
                End Using
            Else
                Throw
            End If
        End Try

        HandleErrors(intResponseCode, bytResponse)
        Return New WebServiceResult(Of Tresponse)(intResponseCode, ms_eEncoding.GetString(bytResponse))
    End Function

    ''' <summary>
    ''' Async POST that mirrors ProcessPost. The body write and the response are both awaited, and
    ''' the abort timer covers both.
    ''' </summary>
    Public Shared Async Function ProcessPostAsync(Of Tresponse)(strBaseUri As String, strEndpoint As String, objBody As Object, Optional dicParameters As Dictionary(Of String, String) = Nothing, Optional intTimeout? As Integer = Nothing) As Task(Of WebServiceResult(Of Tresponse))
        Dim wrqRequest As HttpWebRequest = WebRequest.Create(GetUri(strBaseUri, strEndpoint, dicParameters)), bytRequest As Byte(), bytResponse As Byte(), intResponseCode As Integer

        wrqRequest.Method = "POST"
        wrqRequest.UserAgent = "Loyalty app API/" & My.Application.Info.Version.ToString(2)
        wrqRequest.ContentType = "application/json"
        wrqRequest.Accept = "application/json"
        wrqRequest.Headers.Add("Accept-Charset", "utf-8")

        If intTimeout.HasValue Then
            wrqRequest.Timeout = intTimeout.Value
            AbortAfterTimeout(wrqRequest, intTimeout.Value)
        End If

        bytRequest = ms_eEncoding.GetBytes(JsonConvert.SerializeObject(objBody, ms_jssSettings))

        ' The request stream is obtained asynchronously and closed before GetResponseAsync, so the
        ' full body is sent before the reply is awaited.
        Using sData As Stream = Await wrqRequest.GetRequestStreamAsync()
            sData.Write(bytRequest, 0, bytRequest.Length)
        End Using

        Try
            Dim wrsResponse As WebResponse = Await wrqRequest.GetResponseAsync()
            intResponseCode = CType(CType(wrsResponse, HttpWebResponse).StatusCode, Integer)

            Using sData As Stream = wrsResponse.GetResponseStream()
                bytResponse = Await ReadStreamAsync(sData)
            End Using

        Catch wexException As WebException
            'If WebException was triggered as a result of incorrect HTTP status code (meaning:  other than 2xx), handle that error as usual. For any other error, rethrow WebException.
            If wexException.Status = WebExceptionStatus.ProtocolError Then
                intResponseCode = CType(CType(wexException.Response, HttpWebResponse).StatusCode, Integer)
                Using sData As Stream = wexException.Response.GetResponseStream()
                    bytResponse = ReadStream(sData)
                End Using
            Else
                Throw
            End If
        End Try

        HandleErrors(intResponseCode, bytResponse)
        Return New WebServiceResult(Of Tresponse)(intResponseCode, ms_eEncoding.GetString(bytResponse))
    End Function

    ''' <summary>
    ''' Async counterpart of ProcessPostNoCheck. The status is left for the caller to check.
    ''' </summary>
    Public Shared Async Function ProcessPostNoCheckAsync(strBaseUri As String, strEndpoint As String, objBody As Object, Optional dicParameters As Dictionary(Of String, String) = Nothing, Optional intTimeout? As Integer = Nothing) As Task(Of WebServiceResult)
        ' Async form of the NoCheck POST. The only difference from ProcessPostAsync is that no
        ' status check is made before returning.
        Dim wrqRequest As HttpWebRequest = WebRequest.Create(GetUri(strBaseUri, strEndpoint, dicParameters)), bytRequest As Byte(), bytResponse As Byte(), intResponseCode As Integer

        wrqRequest.Method = "POST"
        wrqRequest.UserAgent = "Loyalty app API/" & My.Application.Info.Version.ToString(2)
        wrqRequest.ContentType = "application/json"
        wrqRequest.Accept = "application/json"
        wrqRequest.Headers.Add("Accept-Charset", "utf-8")

        If intTimeout.HasValue Then
            wrqRequest.Timeout = intTimeout.Value
            AbortAfterTimeout(wrqRequest, intTimeout.Value)
        End If

        bytRequest = ms_eEncoding.GetBytes(JsonConvert.SerializeObject(objBody, ms_jssSettings))

        Using sData As Stream = Await wrqRequest.GetRequestStreamAsync()
            sData.Write(bytRequest, 0, bytRequest.Length)
        End Using

        Try
            Dim wrsResponse As WebResponse = Await wrqRequest.GetResponseAsync()
            intResponseCode = CType(CType(wrsResponse, HttpWebResponse).StatusCode, Integer)

            Using sData As Stream = wrsResponse.GetResponseStream()
                bytResponse = Await ReadStreamAsync(sData)
            End Using

        Catch wexException As WebException
            'If WebException was triggered as a result of incorrect HTTP status code (meaning:  other than 2xx), handle that error as usual. For any other error, rethrow WebException.
            If wexException.Status = WebExceptionStatus.ProtocolError Then
                intResponseCode = CType(CType(wexException.Response, HttpWebResponse).StatusCode, Integer)
                Using sData As Stream = wexException.Response.GetResponseStream()
                    bytResponse = ReadStream(sData)
                End Using
            Else
                Throw
            End If
        End Try

        ' Returns any status, 4xx and 5xx included, together with the raw reply text, leaving
        ' interpretation to the caller.
        Return New WebServiceResult(intResponseCode, ms_eEncoding.GetString(bytResponse))
    End Function

    ''' <summary>
    ''' Async PUT with the same steps as ProcessPostAsync, apart from the HTTP method.
    ''' </summary>
    Public Shared Async Function ProcessPutAsync(Of Tresponse)(strBaseUri As String, strEndpoint As String, objBody As Object, Optional dicParameters As Dictionary(Of String, String) = Nothing, Optional intTimeout? As Integer = Nothing) As Task(Of WebServiceResult(Of Tresponse))
        Dim wrqRequest As HttpWebRequest = WebRequest.Create(GetUri(strBaseUri, strEndpoint, dicParameters)), bytRequest As Byte(), bytResponse As Byte(), intResponseCode As Integer

        wrqRequest.Method = "PUT"
        wrqRequest.UserAgent = "Loyalty app API/" & My.Application.Info.Version.ToString(2)
        wrqRequest.ContentType = "application/json"
        wrqRequest.Accept = "application/json"
        wrqRequest.Headers.Add("Accept-Charset", "utf-8")

        If intTimeout.HasValue Then
            wrqRequest.Timeout = intTimeout.Value
            AbortAfterTimeout(wrqRequest, intTimeout.Value)
        End If

        bytRequest = ms_eEncoding.GetBytes(JsonConvert.SerializeObject(objBody, ms_jssSettings))

        Using sData As Stream = Await wrqRequest.GetRequestStreamAsync()
            sData.Write(bytRequest, 0, bytRequest.Length)
        End Using

        Try
            Dim wrsResponse As WebResponse = Await wrqRequest.GetResponseAsync()
            intResponseCode = CType(CType(wrsResponse, HttpWebResponse).StatusCode, Integer)

            Using sData As Stream = wrsResponse.GetResponseStream()
                bytResponse = Await ReadStreamAsync(sData)
            End Using

        Catch wexException As WebException
            'If WebException was triggered as a result of incorrect HTTP status code (meaning:  other than 2xx), handle that error as usual. For any other error, rethrow WebException.
            If wexException.Status = WebExceptionStatus.ProtocolError Then
                intResponseCode = CType(CType(wexException.Response, HttpWebResponse).StatusCode, Integer)
                Using sData As Stream = wexException.Response.GetResponseStream()
                    bytResponse = ReadStream(sData)
                End Using
            Else
                Throw
            End If
        End Try

        HandleErrors(intResponseCode, bytResponse)
        Return New WebServiceResult(Of Tresponse)(intResponseCode, ms_eEncoding.GetString(bytResponse))
    End Function

    ''' <summary>
    ''' Async DELETE that completes with no value. It faults with the same exceptions ProcessDelete
    ''' would throw.
    ''' </summary>
    Public Shared Async Function ProcessDeleteAsync(strBaseUri As String, strEndpoint As String, objBody As Object, Optional dicParameters As Dictionary(Of String, String) = Nothing, Optional intTimeout? As Integer = Nothing) As Task
        Dim wrqRequest As HttpWebRequest = WebRequest.Create(GetUri(strBaseUri, strEndpoint, dicParameters)), bytRequest As Byte(), bytResponse As Byte(), intResponseCode As Integer

        wrqRequest.Method = "DELETE"
        wrqRequest.UserAgent = "Loyalty app API/" & My.Application.Info.Version.ToString(2)
        wrqRequest.ContentType = "application/json"
        wrqRequest.Accept = "application/json"
        wrqRequest.Headers.Add("Accept-Charset", "utf-8")

        If intTimeout.HasValue Then
            wrqRequest.Timeout = intTimeout.Value
            AbortAfterTimeout(wrqRequest, intTimeout.Value)
        End If

        ' As in ProcessDelete, a request stream is opened only when objBody is provided. The body
        ' is written with GetRequestStream rather than an awaited call.
        If objBody IsNot Nothing Then
            bytRequest = ms_eEncoding.GetBytes(JsonConvert.SerializeObject(objBody, ms_jssSettings))

            Using sData As Stream = wrqRequest.GetRequestStream()
                sData.Write(bytRequest, 0, bytRequest.Length)
            End Using
        End If

        Try
            Dim wrsResponse As WebResponse = Await wrqRequest.GetResponseAsync()
            intResponseCode = CType(CType(wrsResponse, HttpWebResponse).StatusCode, Integer)

            Using sData As Stream = wrsResponse.GetResponseStream()
                bytResponse = Await ReadStreamAsync(sData)
            End Using

        Catch wexException As WebException
            'If WebException was triggered as a result of incorrect HTTP status code (meaning:  other than 2xx), handle that error as usual. For any other error, rethrow WebException.
            If wexException.Status = WebExceptionStatus.ProtocolError Then
                intResponseCode = CType(CType(wexException.Response, HttpWebResponse).StatusCode, Integer)
                Using sData As Stream = wexException.Response.GetResponseStream()
                    bytResponse = ReadStream(sData)
                End Using
            Else
                Throw
            End If
        End Try

        ' A 4xx or 5xx reply faults the returned Task through HandleErrors. Any other status
        ' completes it normally.
        HandleErrors(intResponseCode, bytResponse)
    End Function

    ''' <summary>
    ''' Async counterpart of ReadStream. It follows the same 256-byte chunking and stops when
    ''' ReadAsync returns 0.
    ''' </summary>
    Private Shared Async Function ReadStreamAsync(sSource As Stream) As Task(Of Byte())
        Dim abytBuffer As Byte() = New Byte(255) {}, msDestination As MemoryStream, intLength As Integer
        msDestination = New MemoryStream()
        Try
            Do
                ' Each chunk is awaited. The buffer is reused between reads, which works because
                ' each chunk is copied into the MemoryStream before the next read.
                intLength = Await sSource.ReadAsync(abytBuffer, 0, abytBuffer.Length)
                msDestination.Write(abytBuffer, 0, intLength)
            Loop Until intLength = Nothing
            Return msDestination.ToArray()
        Finally
            If msDestination IsNot Nothing Then
                msDestination.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Aborts the request once the timeout in milliseconds elapses, since HttpWebRequest.Timeout
    ''' does not apply to the async calls.
    ''' </summary>
    Private Shared Sub AbortAfterTimeout(wrqRequest As HttpWebRequest, intTimeout As Integer)
        ' The CancellationTokenSource starts counting intTimeout milliseconds as soon as it is
        ' created. The countdown therefore covers the body write and the reply, not just the
        ' response wait.
        Dim ctsTimeout As New System.Threading.CancellationTokenSource(intTimeout)
        ' The callback runs when the delay elapses and aborts the request, whatever stage it has
        ' reached. The source is not stored, so nothing here cancels the timer once the request
        ' finishes.
        ctsTimeout.Token.Register(Sub() wrqRequest.Abort())
    End Sub
End Class
