Imports System.Net
Imports ValtaTro.Manager
Imports ValtaTro.Service

''' <summary>
''' The rules that the printing jobs and the API calls rest on.
''' </summary>
Public Class RulesTests

    ''' <summary>
    ''' Exposes BasePrinter's protected helpers. The print overrides are empty because only the
    ''' helpers are called.
    ''' </summary>
    Private Class Rules
        Inherits BasePrinter
        Public Sub New()
            ' An empty Config and Order are enough because nothing is printed.
            MyBase.New(New Config(), New Order())
        End Sub
        Protected Overrides Sub PrintSingle()
        End Sub
        Protected Overrides Sub PrintMultiple()
        End Sub
        Public Function Number(value As String) As String
            Return GetNumber(New Order With {.Number = value})
        End Function
        Public Function Lines(text As String, maxLength As Integer) As List(Of String)
            Return GetLines(text, maxLength)
        End Function
    End Class

    <Fact>
    Public Sub GetNumberDropsThePrefixAndLeadingZeros()
        Dim rules As New Rules()
        ' The first six characters are dropped, then the leading zeros: ABCDEF000123 gives 000123
        ' and then 123. A shorter value such as 12345 is kept whole, and Nothing gives an empty
        ' string.
        Assert.Equal("123", rules.Number("ABCDEF000123"))
        Assert.Equal("", rules.Number("ABCDEF000"))
        Assert.Equal("12345", rules.Number("12345"))
        Assert.Equal("", rules.Number(Nothing))
    End Sub

    <Fact>
    Public Sub GetLinesWrapsOnSpacesAndCutsLongWords()
        Dim rules As New Rules()
        ' Words join while the line stays within maxLength: "ab cd" is 5 characters, and adding "
        ' ef" would make 8.
        Assert.Equal({"ab cd", "ef"}, rules.Lines("ab cd ef", 6))
        ' A word longer than the limit is cut at 6 characters. The rest, "gh", stays on its own
        ' line even though "gh ij" would fit.
        Assert.Equal({"abcdef", "gh", "ij"}, rules.Lines("abcdefgh ij", 6))
        ' Empty text still yields one empty line.
        Assert.Equal({""}, rules.Lines("", 6))
    End Sub

    ''' <summary>
    ''' Id is left out of the JSON, and a date is written as year/month/day with its time dropped.
    ''' </summary>
    Private Class Dated
        Inherits JsonObject
        Public Property Id As String = "x"
        Public Property Day As New DateTime(2026, 12, 16, 10, 5, 0)
    End Class

    <Fact>
    Public Sub JsonObjectLeavesOutIdAndWritesDates()
        Assert.Equal("{""Day"":""2026/12/16""}", New Dated().ToString())
        ' ErrorResponse is written with the lower-case keys code and message.
        Assert.Equal("{""code"":""404"",""message"":""Not found""}", New ErrorResponse("404", "Not found").ToString())
    End Sub

    ''' <summary>
    ''' Answers one request on a loopback port with the given status and body, and hands back the
    ''' request's method and body.
    ''' </summary>
    Private Shared Function Serve(status As Integer, body As String, send As Func(Of String, Task)) As String
        Dim listener As New HttpListener()
        ' The port is drawn from 20000 to 39999, since the upper bound of Next is exclusive.
        Dim port As Integer = New Random().Next(20000, 40000)
        listener.Prefixes.Add($"http://127.0.0.1:{port}/")
        listener.Start()
        Try
            ' The context is requested before send starts, so the client's request has a waiting
            ' receiver.
            Dim pending = listener.GetContextAsync()
            Dim task = send($"http://127.0.0.1:{port}/orders")
            ' Blocks until the request arrives. The body is read in full before the reply is
            ' written.
            Dim context = pending.Result
            Dim received As String = context.Request.HttpMethod & " " & New IO.StreamReader(context.Request.InputStream).ReadToEnd()
            context.Response.StatusCode = status
            Dim bytes = Text.Encoding.UTF8.GetBytes(body)
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ' Closing the response completes the reply so the client call can finish.
            context.Response.Close()
            ' GetResult rethrows the client's own exception rather than an AggregateException,
            ' which the error-reply test relies on.
            task.GetAwaiter().GetResult()
            Return received
        Finally
            ' The listener is stopped on every path, including when the client call throws.
            listener.Stop()
        End Try
    End Function

    <Fact>
    Public Sub RestClientSendsJsonAndReadsTheReply()
        Dim reply As ErrorResponse = Nothing
        Dim received = Serve(200, "{""code"":""1"",""message"":""ok""}", Async Function(url)
                                                                                        ' Post sends the string as the request body with
                                                                                        ' method POST and parses the reply into
                                                                                        ' ErrorResponse.
                                                                                        reply = Await RestClient.Post(Of ErrorResponse)(url, "{""a"":1}")
                                                                                    End Function)
        Assert.Equal("POST {""a"":1}", received)
        Assert.Equal("ok", reply.Message)
    End Sub

    <Fact>
    Public Sub RestClientTurnsAnErrorReplyIntoAnException()
        Dim e = Assert.ThrowsAny(Of Exception)(Sub() Serve(404, "{""code"":""404"",""message"":""Not found""}", Function(url) RestClient.Get(Of Object)(url)))
        ' An error status with a JSON body becomes an exception whose message is the code, a
        ' space, and the message.
        Assert.Equal("404 Not found", e.Message)
        e = Assert.ThrowsAny(Of Exception)(Sub() Serve(500, "", Function(url) RestClient.DeletePut(Of Object)(url)))
        ' With an empty body, the exception carries a fixed message of its own instead.
        Assert.Equal("Амжилтгүй боллоо", e.Message)
    End Sub
End Class
