Imports System.IdentityModel.Tokens.Jwt
Imports System.ServiceProcess
Imports GraphQL.Client.Http
Imports GraphQL.Client.Serializer.Newtonsoft

''' <summary>
''' The Windows service ValtaTroAgentSvc: on start it gets a device token from the API and keeps the
''' onPrintOrder subscription of the token's branch; each order goes to the configured printers.
''' </summary>
Public Class Server
    Inherits ServiceBase

    Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(Server).ToString())

    Private properties As Properties
    Private client As SubscriptionClient

    Public Sub New()
        ServiceName = "ValtaTroAgentSvc"
    End Sub

    ''' <summary>
    ''' Logs to ValtaTro.Service.log beside the executable, then runs the service.
    ''' </summary>
    Public Shared Sub Main()
        Dim appender As New log4net.Appender.FileAppender With {
            .File = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Server).Assembly.Location), "ValtaTro.Service.log"),
            .Layout = New log4net.Layout.PatternLayout("%date %-5level %logger - %message%newline")
        }
        appender.ActivateOptions()
        log4net.Config.BasicConfigurator.Configure(appender)
        ServiceBase.Run(New Server())
    End Sub

    Protected Overrides Sub OnStart(args() As String)
        properties = Properties.Load()
        Dim token As String = GetToken().Result
        Dim branch As String = New JwtSecurityTokenHandler().ReadJwtToken(token).Claims.First(Function(claim) claim.Type = "branchId").Value
        logger.Info($"Device token for branch {branch}")

        client = New SubscriptionClient(properties.RealtimeUrl) With {.Token = token, .Branch = branch}
        AddHandler client.Received, AddressOf Received
        client.Start()
    End Sub

    Protected Overrides Sub OnStop()
        If client IsNot Nothing Then client.Stop()
    End Sub

    ''' <summary>
    ''' The device token, asked for the way FrmPrinter asks for it.
    ''' </summary>
    Private Async Function GetToken() As Task(Of String)
        Dim graphQlClient As New GraphQLHttpClient(properties.ApiUrl, New NewtonsoftJsonSerializer())
        graphQlClient.HttpClient.DefaultRequestHeaders.Add("Authorization", "YOUR_DEVICE_API_SECRET")
        Dim response = Await graphQlClient.SendMutationAsync(Of GetDeviceToken)(Mutation.GetToken(properties.ApiKey))
        If response.Data?.GetDeviceToken Is Nothing Then
            Throw New InvalidOperationException("No device token: " & String.Join("; ", If(response.Errors, {}).Select(Function(e) e.Message)))
        End If
        Return response.Data.GetDeviceToken.Token
    End Function

    ''' <summary>
    ''' Every active printer of the order's channel ("*" is every channel) prints the order's items
    ''' of its collection, where it has any.
    ''' </summary>
    Private Sub Received(data As SubscriptionData)
        Dim order As Order = data?.Data?.OnPrintOrder
        If order Is Nothing Then Return

        For Each config As Config In properties.Printers
            If Not config.Active OrElse (config.ChannelId <> "*" AndAlso config.ChannelId <> order.ChannelId) Then Continue For

            Dim items = order.Items.Where(Function(item) item.Categories.Contains(config.CollectionId)).ToList()
            If items.Count = 0 Then Continue For

            Try
                PrinterFactory.Create(config, order.WithItems(items)).Print()
                If config.WithSound Then Media.SystemSounds.Beep.Play()
            Catch ex As Exception
                logger.Error($"Order {order.Number} on {config.Printer}", ex)
            End Try
        Next
    End Sub
End Class
