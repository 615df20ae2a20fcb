' Stand-in for the ValtaTro GraphQL API server, which can't be had here. One HTTPS/WSS port on
' localhost, answered from a data file (device secret, devices with API key and branch,
' categories, channels):
'   POST /graphql                the getDeviceToken mutation and the getCategories and getChannels
'                                queries (the last two need a token that it issued)
'   wss://.../graphql            graphql-ws subscriptions to onPrintOrder
'   POST /orders?branchId=ID     pushes the order (JSON) to that branch's subscriptions; answers
'                                {"delivered": count}
' Usage: mono ApiServer.exe PORT DATA.json CERTIFICATE.pfx
Imports System.Collections.Concurrent
Imports System.IdentityModel.Tokens.Jwt
Imports System.IO
Imports System.Net
Imports System.Security.Authentication
Imports System.Security.Claims
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading
Imports Microsoft.IdentityModel.Tokens
Imports Newtonsoft.Json.Linq
Imports WebSocketSharp
Imports WebSocketSharp.Server

Module Program
    Friend Data As JObject
    ''' <summary>
    ''' The tokens it issued, with their branch.
    ''' </summary>
    Friend ReadOnly Tokens As New ConcurrentDictionary(Of String, String)
    ''' <summary>
    ''' Open subscriptions by session and subscription id, with their branch.
    ''' </summary>
    Friend ReadOnly Subscriptions As New ConcurrentDictionary(Of Tuple(Of String, String), String)
    Private ReadOnly SigningKey As New SymmetricSecurityKey(Guid.NewGuid().ToByteArray().Concat(Guid.NewGuid().ToByteArray()).ToArray())
    Private server As HttpServer

    Sub Main(args As String())
        Data = JObject.Parse(File.ReadAllText(args(1)))
        server = New HttpServer(IPAddress.Loopback, CInt(args(0)), True)
        server.SslConfiguration.ServerCertificate = New X509Certificate2(args(2), "")
        server.SslConfiguration.EnabledSslProtocols = SslProtocols.Tls12
        AddHandler server.OnPost, AddressOf Post
        server.AddWebSocketService(Of Realtime)("/graphql")
        server.Start()
        Console.WriteLine($"API stand-in on https://localhost:{args(0)}/graphql")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Private Sub Post(sender As Object, e As HttpRequestEventArgs)
        Dim body As String = New StreamReader(e.Request.InputStream, Encoding.UTF8).ReadToEnd()
        Dim status As Integer = 200
        Dim reply As JObject
        Try
            If e.Request.Url.AbsolutePath = "/orders" Then
                reply = New JObject(New JProperty("delivered", Push(e.Request.QueryString("branchId"), JObject.Parse(body))))
            Else
                reply = Answer(JObject.Parse(body), e.Request.Headers("Authorization"), status)
            End If
        Catch ex As Exception
            status = 400
            reply = Errors(ex.Message)
        End Try
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(reply.ToString())
        e.Response.StatusCode = status
        e.Response.ContentType = "application/json; charset=utf-8"
        e.Response.ContentLength64 = bytes.Length
        e.Response.OutputStream.Write(bytes, 0, bytes.Length)
        e.Response.Close()
    End Sub

    Private Function Errors(message As String) As JObject
        Return New JObject(New JProperty("errors", New JArray(New JObject(New JProperty("message", message)))))
    End Function

    Private Function Result(field As String, value As JToken) As JObject
        Return New JObject(New JProperty("data", New JObject(New JProperty(field, value))))
    End Function

    Private Function Answer(request As JObject, authorization As String, ByRef status As Integer) As JObject
        Dim query As String = request.Value(Of String)("query")
        If query.Contains("getDeviceToken") Then
            Dim apiKey As String = request.SelectToken("variables.apiKey")?.ToString()
            Dim device = Data("devices").FirstOrDefault(Function(d) d.Value(Of String)("apiKey") = apiKey)
            If authorization <> Data.Value(Of String)("secret") OrElse device Is Nothing Then
                status = 401
                Return Errors("Unknown device secret or API key")
            End If
            Dim branch As String = device.Value(Of String)("branchId")
            Dim token As String = New JwtSecurityTokenHandler().WriteToken(New JwtSecurityToken(
                "api-stand-in", "device", {New Claim("branchId", branch)}, Date.UtcNow, Date.UtcNow.AddHours(12),
                New SigningCredentials(SigningKey, SecurityAlgorithms.HmacSha256)))
            Tokens(token) = branch
            Return Result("getDeviceToken", New JObject(New JProperty("token", token)))
        End If

        If authorization Is Nothing OrElse Not Tokens.ContainsKey(authorization) Then
            status = 401
            Return Errors("Unknown token")
        End If
        ' The data file's categories and channels are returned whole, whatever fields the query
        ' selects, where a GraphQL server returns only the selected fields.
        If query.Contains("getCategories") Then Return Result("getCategories", Data("categories"))
        If query.Contains("getChannels") Then Return Result("getChannels", Data("channels"))
        Return Errors("Unknown query")
    End Function

    ''' <summary>
    ''' Sends the order to every subscription of the branch and counts them.
    ''' </summary>
    Private Function Push(branch As String, order As JObject) As Integer
        Dim sessions = server.WebSocketServices("/graphql").Sessions
        Dim delivered As Integer = 0
        For Each subscription In Subscriptions.Where(Function(s) s.Value = branch).ToList()
            Dim message As New JObject(
                New JProperty("type", "data"),
                New JProperty("id", subscription.Key.Item2),
                New JProperty("payload", Result("onPrintOrder", order)))
            sessions.SendTo(message.ToString(Newtonsoft.Json.Formatting.None), subscription.Key.Item1)
            delivered += 1
        Next
        Return delivered
    End Function
End Module

''' <summary>
''' One graphql-ws connection. The "header" query parameter (base64 JSON) must carry a token that
''' the stand-in issued.
''' </summary>
Public Class Realtime
    Inherits WebSocketBehavior

    Public Sub New()
        Protocol = "graphql-ws"
    End Sub

    Protected Overrides Sub OnOpen()
        Dim authorization As String = Nothing
        Try
            Dim header As String = Encoding.UTF8.GetString(Convert.FromBase64String(Context.QueryString("header")))
            authorization = JObject.Parse(header).Value(Of String)("Authorization")
        Catch ex As Exception
        End Try
        If authorization Is Nothing OrElse Not Tokens.ContainsKey(authorization) Then
            Sessions.CloseSession(ID, CloseStatusCode.PolicyViolation, "Unknown token")
        End If
    End Sub

    Protected Overrides Sub OnMessage(e As MessageEventArgs)
        Dim message As JObject = JObject.Parse(e.Data)
        Dim key As Tuple(Of String, String) = Tuple.Create(ID, message.Value(Of String)("id"))
        Select Case message.Value(Of String)("type")
            Case "connection_init"
                Send("{""type"":""connection_ack""}")
            Case "start"
                Dim request As JObject = JObject.Parse(message.SelectToken("payload.data").ToString())
                Subscriptions(key) = request.SelectToken("variables.branchId").ToString()
            Case "stop"
                Dim branch As String = Nothing
                Subscriptions.TryRemove(key, branch)
        End Select
    End Sub

    Protected Overrides Sub OnClose(e As CloseEventArgs)
        Dim branch As String = Nothing
        For Each key In Subscriptions.Keys.Where(Function(k) k.Item1 = ID).ToList()
            Subscriptions.TryRemove(key, branch)
        Next
    End Sub
End Class
