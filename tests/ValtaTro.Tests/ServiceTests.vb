Imports System.Collections
Imports System.Configuration.Install
Imports System.Net
Imports System.ServiceProcess
Imports System.Threading
Imports Newtonsoft.Json
Imports ValtaTro.Service

''' <summary>
''' ValtaTro.Service under mono-service, on settings that point at the API stand-in.
''' </summary>
Public Class ServiceTests
    Implements IDisposable

    ''' <summary>
    ''' The test output folder, which is handed to mono-service as the service's folder and holds
    ''' the lock file.
    ''' </summary>
    Private ReadOnly folder As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly api As New ApiStandIn()

    Public Sub Dispose() Implements IDisposable.Dispose
        api.Dispose()
    End Sub

    ''' <summary>
    ''' Posts the order as JSON for a branch and returns the "delivered" count from the reply. The
    ''' tests expect 1 while the service runs for branch-1 and 0 otherwise.
    ''' </summary>
    Private Function Submit(branch As String, order As Order) As Integer
        Using web As New WebClient()
            Dim reply As String = web.UploadString($"https://localhost:{api.Port}/orders?branchId={branch}", JsonConvert.SerializeObject(order))
            Return CInt(Linq.JObject.Parse(reply)("delivered"))
        End Using
    End Function

    Private Shared Function Printer(queue As String, type As PrinterType, channel As String, collection As String, Optional active As Boolean = True, Optional paperSize As String = Nothing) As Config
        ' Each printer gets a new Guid as its id.
        Return New Config With {.Id = Guid.NewGuid().ToString(), .Printer = queue, .Type = type, .ChannelId = channel, .CollectionId = collection, .Active = active, .PaperSize = paperSize}
    End Function

    <Fact>
    Public Sub OrdersReachThePrintersOfTheirChannelAndCollection()
        Dim settings As Properties = api.Settings("demo-key")
        ' For SampleOrder on ch1, the kitchen printer takes the food item Бууз, and the normal and
        ' provisional printers take the drink Цай. The ch2 label, the inactive receipt printer and
        ' the dessert label get nothing, so each queue gets exactly one job.
        settings.Printers = New List(Of Config) From {
                Printer(ReceiptQueue, PrinterType.Kitchen, "*", "food"),
                Printer(NormalQueue, PrinterType.Normal, "ch1", "drink"),
                Printer(LabelQueue, PrinterType.Provisional, "ch1", "drink", paperSize:="Large Address"),
                Printer(LabelQueue, PrinterType.Label, "ch2", "food"),
                Printer(ReceiptQueue, PrinterType.Receipt, "*", "drink", active:=False),
                Printer(LabelQueue, PrinterType.Label, "*", "dessert")}
        settings.Save()
        Dim queues = {ReceiptQueue, NormalQueue, LabelQueue}
        ' Job ids are recorded before the service starts, so only the service's jobs are compared.
        Dim before = queues.ToDictionary(Function(q) q, Function(q) JobIds(q))
        Dim lockFile As String = IO.Path.Combine(folder, "service.lock")

        ' mono-service leaves the service running and writes its process id to the lock file.
        ' WaitForExit only waits for the launcher.
        Process.Start("mono-service", $"-l:{lockFile} -d:{folder} ValtaTro.Service.exe").WaitForExit()
        Try
            Dim delivered As Integer = 0
            ' The order is resent once a second, up to 30 times, until the service has connected
            ' and one is delivered.
            For attempt As Integer = 1 To 30
                delivered = Submit("branch-1", SampleOrder())
                If delivered > 0 Then Exit For
                Thread.Sleep(1000)
            Next
            Assert.Equal(1, delivered)
            Assert.Equal(0, Submit("branch-2", SampleOrder()))

            For attempt As Integer = 1 To 30
                ' Waits up to 30 x 500 ms = 15 seconds for every queue to show a new job.
                If queues.All(Function(q) JobIds(q).Except(before(q)).Any()) Then Exit For
                Thread.Sleep(500)
            Next
            ' The two extra seconds let any further job appear before Single checks that each
            ' queue got exactly one.
            Thread.Sleep(2000)
            Dim receiptText = Receipt(NewJobs(ReceiptQueue, before(ReceiptQueue)).Single())
            Assert.Contains("Buuz", receiptText)
            Assert.DoesNotContain("Tsai", receiptText)
            Dim ticket = PostScriptText(NewJobs(NormalQueue, before(NormalQueue)).Single())
            Assert.Contains("Цай", ticket)
            Assert.DoesNotContain("Бууз", ticket)
            ' The label prints after the normal ticket, on its own printer's paper.
            Dim label = NewJobs(LabelQueue, before(LabelQueue)).Single()
            Assert.Contains("%%DocumentMedia: 35x89mm", System.Text.Encoding.ASCII.GetString(label))
            Assert.Contains("1x Цай", PostScriptText(label))
        Finally
            ' SIGTERM goes to the id from the lock file. The loop then waits up to 15 seconds for
            ' the lock file to disappear.
            Process.Start("kill", $"-TERM {IO.File.ReadAllText(lockFile).Trim()}").WaitForExit()
            For attempt As Integer = 1 To 30
                If Not IO.File.Exists(lockFile) Then Exit For
                Thread.Sleep(500)
            Next
        End Try
        ' Once the service has stopped, an order for branch-1 is no longer delivered.
        Assert.Equal(0, Submit("branch-1", SampleOrder()))
    End Sub

    <Fact>
    Public Sub InstallerTakesTheManagersNameAndAccount()
        ' The parameters as installutil hands them in from /name="..." /account="0".
        Dim installer As New ProjectInstaller With {.Context = New InstallContext()}
        ' Install reads these parameters, and the assertions read back the name and the account
        ' that "0" maps to, LocalService.
        installer.Context.Parameters("name") = "ValtaTroTestSvc"
        installer.Context.Parameters("account") = "0"
        installer.Install(New Hashtable())

        Assert.Equal("ValtaTroTestSvc", installer.Installers.OfType(Of ServiceInstaller)().Single().ServiceName)
        Assert.Equal(ServiceAccount.LocalService, installer.Installers.OfType(Of ServiceProcessInstaller)().Single().Account)
    End Sub
End Class
