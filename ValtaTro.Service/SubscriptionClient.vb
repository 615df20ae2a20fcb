' Keeps a GraphQL subscription for print orders open over a WebSocket using the graphql-ws
' protocol. Start runs Listen on its own thread, which reconnects through Connect whenever no
' socket is open and a Token is set. Connect sends connection_init, Receive answers the server's
' connection_ack with the start message from SendSubscription, and each later data message is
' raised as Received. Stop clears the active flag and waits for Listen, which then sends stop for
' the same subscription id and closes the socket. Token and Branch are read on each connect, so
' they can be set after construction.
Imports System.Net.Security
Imports System.Security.Authentication
Imports System.Text
Imports System.Threading
Imports Newtonsoft.Json
Imports WebSocketSharp

Public Class SubscriptionClient

    Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Server).ToString())

    ''' <summary>
    ''' Generated once per instance and reused as the subscription id on every reconnect and in
    ''' Deregister.
    ''' </summary>
    Private ReadOnly id As String
    Private client As WebSocket
    Private ReadOnly url As String
    Private active As Boolean
    Private processor As Thread

    Public Property Token As String

    Public Property Branch As String

    Public Event Received(data As SubscriptionData)

    Public ReadOnly Property Host As String
        Get
            If String.IsNullOrEmpty(url) Then Return String.Empty

            Return New Uri(url).Host
        End Get
    End Property

    Public ReadOnly Property IsAlive As Boolean
        Get
            ' ReadyState is not reliable.
            Return client IsNot Nothing AndAlso client.IsAlive
        End Get
    End Property

    Public Sub New(url As String)
        Me.url = url
        Me.id = Guid.NewGuid().ToString()
    End Sub

    Public Sub Start()
        logger.Info("Subscription is starting ...")

        active = True
        processor = New Thread(AddressOf Listen)
        processor.Start()

        logger.Info("Subscription is started.")
    End Sub

    Public Sub [Stop]()
        logger.Info("Subscription is stoping ...")

        active = False
        If processor IsNot Nothing AndAlso processor.IsAlive Then processor.Join()

        logger.Info("Subscription is stopped.")
    End Sub

    Private Sub Listen()
        ' Starting an hour back lets the first attempt run immediately; after that, attempts are
        ' at least 10 seconds apart, checked once a second.
        Dim lastTry As DateTime = DateTime.Now.AddHours(-1)

        While active
            Try
                If client Is Nothing OrElse client.ReadyState <> WebSocketState.Open Then
                    If active AndAlso DateTime.Now.Subtract(lastTry).TotalSeconds < 10 Then
                        Thread.Sleep(1000)
                        Continue While
                    End If

                    ' Without a Token no connection is tried, but lastTry still advances, so the
                    ' next check waits another 10 seconds.
                    If Not String.IsNullOrEmpty(Me.Token) Then Connect()

                    lastTry = DateTime.Now
                End If
            Catch ex As Exception
                logger.Error("Process", ex)
            End Try
        End While

        ' Reached only after Stop; an open socket is told to stop the subscription before a normal
        ' close.
        If client IsNot Nothing AndAlso client.ReadyState = WebSocketState.Open Then
            Deregister()

            ' notify to close
            client.Close(CloseStatusCode.Normal)
        End If
    End Sub

    Private Sub Connect()
        ' The token and host are sent as a JSON object, UTF-8 then Base64 encoded, in the header
        ' query parameter.
        Dim extra As String = $"{{""Authorization"":""{Me.Token}"",""host"": ""{Host}""}}"
        Dim base64_extra As String = Convert.ToBase64String(Encoding.UTF8.GetBytes(extra))
        Dim uriBuilder = New UriBuilder(url) With {
            .Query = $"header={base64_extra}&payload=e30="
        }

        Try
            client = New WebSocket(uriBuilder.Uri.AbsoluteUri, "graphql-ws")
            client.SslConfiguration.EnabledSslProtocols = SslProtocols.Tls12
            client.SslConfiguration.ServerCertificateValidationCallback = Function(sender, cert, chain, errors) errors = SslPolicyErrors.None
            ' The handler is attached before Connect, so the server's reply to connection_init is
            ' not missed. A failure here is only logged; Listen sees no open socket and retries
            ' after the 10-second gap.
            AddHandler client.OnMessage, AddressOf Receive
            client.Connect()
            SendConnectionInit()
        Catch ex As Exception
            logger.Error("Subscription is failed.", ex)
        End Try
    End Sub

    Private Sub Receive(sender As Object, e As MessageEventArgs)
        logger.Info("Message : " & e.Data)

        Dim res = JsonConvert.DeserializeObject(Of SubscriptionResponse)(e.Data)
        ' Message types other than connection_ack and data are ignored.
        Select Case res.Type
            Case "connection_ack"
                SendSubscription()
            Case "data"
                RaiseEvent Received(res.Payload)
        End Select
    End Sub

    Private Sub SendConnectionInit()
        client.Send("{""type"": ""connection_init""}")
    End Sub

    ''' <summary>
    ''' The GraphQL query is escaped as a JSON string because it is nested inside payload.data;
    ''' Branch fills the branchId variable, and the listed fields are what OnPrintOrder receives.
    ''' </summary>
    Private Sub SendSubscription()
        Dim message_data As String = $"{{\""query\"": \""subscription onPrintOrder($branchId: ID!){{ onPrintOrder(branchId: $branchId){{ id number createdAt branchName channelId type deliveryDate tableName waiter printType items {{name code quantity price kitchen categories options comment}} }} }}\"", \""variables\"": {{\""branchId\"":\""{Me.Branch}\""}} }}"

        Dim message = $"{{""id"": ""{id}"",""payload"": {{""data"": ""{message_data}"",""extensions"": {{""authorization"": {{""Authorization"":""{Me.Token}"",""host"": ""{Host}""}}}}}},""type"": ""start""}}"
        client.Send(message)
    End Sub

    Private Sub Deregister()
        Dim message = $"{{""type"": ""stop"",""id"": ""{id}""}}"
        client.Send(message)
    End Sub

End Class

''' <summary>
''' Envelope of each graphql-ws message; its type selects the handling in Receive.
''' </summary>
Public Class SubscriptionResponse
    <JsonProperty("type")>
    Public Property Type As String

    <JsonProperty("id")>
    Public Property Id As String

    <JsonProperty("payload")>
    Public Property Payload As SubscriptionData
End Class

''' <summary>
''' Payload of a data message; its data object deserializes into OnPrintOrder.
''' </summary>
Public Class SubscriptionData
    <JsonProperty("data")>
    Public Property Data As OnPrintOrder
End Class
