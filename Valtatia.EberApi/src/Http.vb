Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json

''' <summary>
''' The HTTP calls behind EberIntegration. The API key goes out as a bearer token and a request
''' body as JSON. Any reply, a 4xx or 5xx one too, returns its body, so that the caller reads the
''' "error" field in it; only a failed connection throws.
''' </summary>
Friend NotInheritable Class Http

    Friend Class HttpResponse

        Public Property Body As String

    End Class

    Private Shared ReadOnly s_objClient As New HttpClient()

    Public Shared Function WebGet(strUrl As String, strApiKey As String) As HttpResponse
        Return WebGetAsync(strUrl, strApiKey).GetAwaiter().GetResult()
    End Function

    Public Shared Function WebGetAsync(strUrl As String, strApiKey As String) As Task(Of HttpResponse)
        Return SendAsync(New HttpRequestMessage(HttpMethod.Get, strUrl), strApiKey)
    End Function

    Public Shared Function WebPost(strUrl As String, strApiKey As String, objBody As Object) As HttpResponse
        Return WebPostAsync(strUrl, strApiKey, objBody).GetAwaiter().GetResult()
    End Function

    Public Shared Function WebPostAsync(strUrl As String, strApiKey As String, objBody As Object) As Task(Of HttpResponse)
        Dim request As New HttpRequestMessage(HttpMethod.Post, strUrl)
        request.Content = New StringContent(JsonConvert.SerializeObject(objBody), Text.Encoding.UTF8, "application/json")
        Return SendAsync(request, strApiKey)
    End Function

    ''' <summary>
    ''' ConfigureAwait(False) keeps the blocking twins from waiting on a UI thread that they hold.
    ''' </summary>
    Private Shared Async Function SendAsync(request As HttpRequestMessage, strApiKey As String) As Task(Of HttpResponse)
        Using request
            request.Headers.Authorization = New AuthenticationHeaderValue("Bearer", strApiKey)
            request.Headers.Accept.Add(New MediaTypeWithQualityHeaderValue("application/json"))
            Using reply As HttpResponseMessage = Await s_objClient.SendAsync(request).ConfigureAwait(False)
                Return New HttpResponse With {
                    .Body = Await reply.Content.ReadAsStringAsync().ConfigureAwait(False)
                }
            End Using
        End Using
    End Function

End Class
