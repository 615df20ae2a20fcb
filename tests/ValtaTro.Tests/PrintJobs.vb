Imports System.IO
Imports System.Text.RegularExpressions
Imports ValtaTro.Service

''' <summary>
''' Reads what reached the CUPS queues that stubs/setup.sh adds: CUPS keeps each job's data in
''' /var/spool/cups (PreserveJobFiles).
''' </summary>
Public Module PrintJobs
    ''' <summary>
    ''' The receipt queue gets raw ESC/POS bytes, read with Receipt. The label and normal queues get
    ''' PostScript, read with PostScriptText.
    ''' </summary>
    Public Const ReceiptQueue As String = "ValtaTro_Receipt"
    Public Const LabelQueue As String = "ValtaTro_Label"
    Public Const NormalQueue As String = "ValtaTro_Normal"

    Private Function Lpstat(args As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo("lpstat", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' The output is read to the end before WaitForExit so that a full pipe cannot block
            ' the child process.
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    Public Function JobIds(queue As String) As List(Of Integer)
        ' "-W all" also lists completed jobs. Each line that starts with queue-N yields job id N,
        ' and Multiline makes ^ match at every line start.
        Return Regex.Matches(Lpstat($"-W all -o {queue}"), $"^{queue}-(\d+)", RegexOptions.Multiline).
            Cast(Of Match)().Select(Function(m) CInt(m.Groups(1).Value)).ToList()
    End Function

    Public Function NewJobs(queue As String, before As List(Of Integer)) As List(Of Byte())
        ' Jobs present now but absent from before are the new ones, taken in id order. The id is
        ' zero-padded to five digits to match the spool file name, so job 42 is read from
        ' d00042-001.
        Return JobIds(queue).Except(before).OrderBy(Function(id) id).
            Select(Function(id) File.ReadAllBytes($"/var/spool/cups/d{id:00000}-001")).ToList()
    End Function

    ''' <summary>
    ''' The data of each job that the order's printing sends to the queue, in order.
    ''' </summary>
    Public Function Print(queue As String, type As PrinterType, order As Order, Optional configure As Action(Of Config) = Nothing) As List(Of Byte())
        ' The printer starts out active on channel "*", and configure can then change any field
        ' before printing.
        Dim config As New Config With {.Printer = queue, .Type = type, .Active = True, .ChannelId = "*"}
        If configure IsNot Nothing Then configure(config)
        ' Job ids are taken before printing so that jobs left by earlier tests are excluded.
        Dim before As List(Of Integer) = JobIds(queue)
        ' NewJobs reads the queue right after Print returns, without waiting, so the jobs must
        ' already be listed by then.
        PrinterFactory.Create(config, order).Print()
        Return NewJobs(queue, before)
    End Function

    ''' <summary>
    ''' The text of a PostScript job, as Ghostscript reads it.
    ''' </summary>
    Public Function PostScriptText(job As Byte()) As String
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllBytes(path, job)
        ' The txtwrite device writes the text it finds on the pages to standard output. -q,
        ' NOPAUSE and BATCH make it run without prompts and exit.
        Using gs As Process = Process.Start(New ProcessStartInfo("gs", $"-q -dNOPAUSE -dBATCH -sDEVICE=txtwrite -sOutputFile=- {path}") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim text As String = gs.StandardOutput.ReadToEnd()
            gs.WaitForExit()
            File.Delete(path)
            Return text
        End Using
    End Function

    Public Function Receipt(job As Byte()) As String
        ' IBM860 matches code page 3, which the receipts select with ESC t 3.
        Return Text.Encoding.GetEncoding("IBM860").GetString(job)
    End Function

    ''' <summary>
    ''' SampleOrder has two items: Бууз at 2 x 1,500.00 in "food", with one option and a comment,
    ''' and Цай at 1 x 800.00 in "drink". The 2 + 1 = 3 units are why the multiple-mode tests expect
    ''' three jobs.
    ''' </summary>
    Public Function SampleOrder() As Order
        Return New Order With {
            .Number = "ORD202600042", .CreatedAt = New DateTime(2026, 12, 16, 9, 30, 0), .Type = "TAKE_AWAY",
            .TableName = "Ширээ 5", .ChannelId = "ch1",
            .Items = New List(Of OrderItem) From {
                New OrderItem With {.Name = "Бууз", .Code = "B01", .Quantity = 2, .Price = 1500D, .Categories = New List(Of String) From {"food"},
                    .Options = New List(Of String) From {"ногоотой"}, .Comment = "халуун"},
                New OrderItem With {.Name = "Цай", .Code = "T01", .Quantity = 1, .Price = 800D, .Categories = New List(Of String) From {"drink"}}
            }
        }
    End Function
End Module
