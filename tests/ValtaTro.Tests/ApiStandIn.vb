Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Runs the API stand-in (stubs/ApiServer) on a free loopback port for one test.
''' </summary>
Public Class ApiStandIn
    Implements IDisposable

    Public ReadOnly Port As Integer
    Private ReadOnly server As Process

    Public Sub New()
        ' The listener on port 0 is given a free loopback port by the system, and that port number
        ' is then used for the server.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        ' The probe is stopped before the server starts so that the server can bind the same port.
        probe.Stop()
        server = Process.Start(New ProcessStartInfo("mono", $"ApiServer.exe {Port} data.json /etc/valtatro-api/api.pfx") With {
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, .UseShellExecute = False, .RedirectStandardOutput = True})
        ' Waits for the server's first line of output before the constructor returns, so tests do
        ' not send requests before that point.
        server.StandardOutput.ReadLine()
    End Sub

    Public Function Settings(apiKey As String) As Service.Properties
        ' The HTTP API and the realtime socket share one port and path; only the scheme differs.
        Return New Service.Properties With {.ApiUrl = $"https://localhost:{Port}/graphql", .RealtimeUrl = $"wss://localhost:{Port}/graphql", .ApiKey = apiKey}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' WaitForExit after Kill makes sure the process has ended before the next test starts its
        ' own server.
        server.Kill()
        server.WaitForExit()
    End Sub
End Class
