Imports ValtaTro.Service

''' <summary>
''' Normal and label printers draw through System.Drawing.Printing, which sends PostScript to CUPS.
''' </summary>
Public Class LabelAndNormalPrinterTests

    <Fact>
    Public Sub NormalTicketNumbersItemsWithOptionsAndWrappedComments()
        Dim order = SampleOrder()
        ' The comment is made long enough to wrap: one word followed by fifteen copies of another,
        ' so the ticket shows a first line starting "- халуун шөл" and a later line that holds
        ' only repeated words.
        order.Items(0).Comment = "халуун " & String.Join(" ", Enumerable.Repeat("шөл", 15))
        Dim text As String = PostScriptText(PrintJobs.Print(NormalQueue, PrinterType.Normal, order).Single())

        Assert.Contains("Order No:ORD202600042", text)
        ' Each " +" accepts any run of spaces between the columns of the text that Ghostscript
        ' extracts. The dot of the price is escaped.
        Assert.Matches("1 Бууз +2x +1,500\.00", text)
        Assert.Contains("- ногоотой", text)
        Assert.Contains("- халуун шөл", text)
        Assert.Matches("- шөл шөл", text)
        Assert.Matches("2 Цай +1x +800\.00", text)
    End Sub

    <Fact>
    Public Sub NormalMultipleModePrintsOneTicketPerUnit()
        ' With Multiple set, the two Бууз units and one Цай unit of SampleOrder give three jobs,
        ' each for 1x.
        Dim jobs = PrintJobs.Print(NormalQueue, PrinterType.Normal, SampleOrder(), Sub(c) c.Multiple = True)

        Assert.Equal(3, jobs.Count)
        Assert.Matches("1 Бууз +1x", PostScriptText(jobs(0)))
        Assert.Matches("1 Цай +1x", PostScriptText(jobs(2)))
    End Sub

    <Fact>
    Public Sub LabelOnThePaperSizeOfTheSettings()
        Dim job = PrintJobs.Print(LabelQueue, PrinterType.Offline, SampleOrder(), Sub(c) c.PaperSize = "Large Address").Single()

        ' The DocumentMedia header of the PostScript shows the paper the label was drawn on, taken
        ' from the config's PaperSize.
        Assert.Contains("%%DocumentMedia: 35x89mm", System.Text.Encoding.ASCII.GetString(job))
        Dim text As String = PostScriptText(job)
        ' The label number loses its first six characters and any leading zeros, so ORD202600042
        ' becomes 600042.
        Assert.Contains("Order No:600042", text)
        Assert.Contains("2x Бууз", text)
        Assert.Contains("+ ногоотой", text)
        Assert.Contains("+ халуун", text)
        ' The check is for the current date, not the order's CreatedAt.
        Assert.Contains(Now.ToString("yyyy-MM-dd"), text)
    End Sub

    <Fact>
    Public Sub LabelWithCodeCountsItsLabels()
        Dim order = SampleOrder()
        order.PrintType = "TAKE_AWAY"
        ' The Provisional type with Multiple prints one label per unit, and the labels are counted
        ' over the whole order.
        Dim jobs = PrintJobs.Print(LabelQueue, PrinterType.Provisional, order, Sub(c) c.Multiple = True)

        Assert.Equal(3, jobs.Count)
        Dim texts = jobs.Select(Function(job) PostScriptText(job)).ToList()
        Assert.Contains("Type: TAKE_AWAY", texts(0))
        Assert.Contains("Table: Ширээ 5", texts(0))
        Assert.Contains("B01", texts(0))
        Assert.Contains("1x Бууз", texts(0))
        ' The count runs over all units: the two Бууз labels are 1/3 and 2/3, and the Цай label is
        ' 3/3.
        Assert.Contains("1/3", texts(0))
        Assert.Contains("2/3", texts(1))
        Assert.Contains("T01", texts(2))
        Assert.Contains("3/3", texts(2))
    End Sub
End Class
