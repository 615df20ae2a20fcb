' Stand-in for the GraphQL.Client packages, which the registry does not serve. It holds only what
' ValtaTro calls: a request, a response, an HTTP client that POSTs {"query","variables"} as JSON
' and reads back the reply's "data" and "errors", and the Newtonsoft serializer it is given.
Imports System.Net.Http
Imports System.Text
Imports System.Threading.Tasks

Namespace GraphQL

    Public Class GraphQLRequest
        <Global.Newtonsoft.Json.JsonProperty("query")>
        Public Property Query As String

        <Global.Newtonsoft.Json.JsonProperty("variables")>
        Public Property Variables As Object

        Public Sub New(query As String, Optional variables As Object = Nothing)
            Me.Query = query
            Me.Variables = variables
        End Sub
    End Class

    Public Class GraphQLError
        <Global.Newtonsoft.Json.JsonProperty("message")>
        Public Property Message As String
    End Class

    Public Class GraphQLResponse(Of T)
        <Global.Newtonsoft.Json.JsonProperty("data")>
        Public Property Data As T

        <Global.Newtonsoft.Json.JsonProperty("errors")>
        Public Property Errors As GraphQLError()
    End Class

End Namespace

Namespace GraphQL.Client.Serializer.Newtonsoft

    Public Class NewtonsoftJsonSerializer
        ''' <summary>
        ''' Uses Json.NET's default settings; the library's serializer applies its own defaults,
        ''' such as camel-case property names, so names are written here as declared.
        ''' </summary>
        Public Function Serialize(value As Object) As String
            Return Global.Newtonsoft.Json.JsonConvert.SerializeObject(value)
        End Function

        Public Function Deserialize(Of T)(json As String) As T
            Return Global.Newtonsoft.Json.JsonConvert.DeserializeObject(Of T)(json)
        End Function
    End Class

End Namespace

Namespace GraphQL.Client.Http

    ''' <summary>
    ''' Unlike the library's GraphQLHttpClient, this client has no WebSocket subscriptions; it only
    ''' sends queries and mutations over HTTP POST.
    ''' </summary>
    Public Class GraphQLHttpClient
        Implements IDisposable

        Private ReadOnly endPoint As String
        Private ReadOnly serializer As Serializer.Newtonsoft.NewtonsoftJsonSerializer

        Public ReadOnly Property HttpClient As New HttpClient()

        Public Sub New(endPoint As String, serializer As Serializer.Newtonsoft.NewtonsoftJsonSerializer)
            Me.endPoint = endPoint
            Me.serializer = serializer
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            HttpClient.Dispose()
        End Sub

        Public Function SendQueryAsync(Of T)(request As GraphQLRequest) As Task(Of GraphQLResponse(Of T))
            Return SendAsync(Of T)(request)
        End Function

        Public Function SendMutationAsync(Of T)(request As GraphQLRequest) As Task(Of GraphQLResponse(Of T))
            Return SendAsync(Of T)(request)
        End Function

        ''' <summary>
        ''' A reply that is not a success code throws HttpRequestException with its status and body.
        ''' </summary>
        Private Async Function SendAsync(Of T)(request As GraphQLRequest) As Task(Of GraphQLResponse(Of T))
            Dim content As New StringContent(serializer.Serialize(request), Encoding.UTF8, "application/json")
            Using response As HttpResponseMessage = Await HttpClient.PostAsync(endPoint, content)
                Dim body As String = Await response.Content.ReadAsStringAsync()
                If Not response.IsSuccessStatusCode Then
                    Throw New HttpRequestException($"{CInt(response.StatusCode)} {response.ReasonPhrase}: {body}")
                End If
                Return serializer.Deserialize(Of GraphQLResponse(Of T))(body)
            End Using
        End Function
    End Class

End Namespace
