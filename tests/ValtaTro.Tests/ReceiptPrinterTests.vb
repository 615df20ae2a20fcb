Imports ValtaTro.Service

''' <summary>
''' Kitchen and Receipt printers: ESC/POS bytes in code page IBM860 on the raw queue.
''' </summary>
Public Class ReceiptPrinterTests
    ''' <summary>
    ''' GS V 0 is the ESC/POS full paper cut.
    ''' </summary>
    Private Shared ReadOnly Cut As String = Chr(&H1D) & "V" & Chr(0)

    <Fact>
    Public Sub KitchenTicketOn80mmHasColumnsPricesAndOneCut()
        ' No width is set, so this is the 80 mm layout the test name refers to.
        Dim jobs = PrintJobs.Print(ReceiptQueue, PrinterType.Kitchen, SampleOrder(), Sub(c) c.WithPrice = True)

        Assert.Single(jobs)
        Dim text As String = Receipt(jobs(0))
        ' ESC @ resets the printer and ESC t 3 selects code page 3 before any text.
        Assert.StartsWith(Chr(&H1B) & "@" & Chr(&H1B) & "t" & Chr(3), text)
        Assert.Contains("Order No:ORD202600042", text)
        ' Cyrillic text is printed in Latin letters, and the order type appears as a word rather
        ' than the raw TAKE_AWAY.
        Assert.Contains("Type   : Avch yavakh", text)
        Assert.Contains("Table  : Shiree 5", text)
        ' At 80 mm an item line is "- ", the name padded to 25, three spaces, the quantity, then
        ' the price right-aligned in 15. For example, 1500 is formatted as 1,500.00.
        Assert.Contains($"- {"Buuz".PadRight(25)}   2x {1500D.ToString("#,##0.00").PadLeft(15)}", text)
        Assert.Contains("   - Nogootoi", text)
        Assert.Contains(" - khaluun", text)
        ' The separator rule at 80 mm is 45 dashes.
        Assert.Contains(New String("-"c, 45), text)
        Assert.EndsWith(Cut, text)
    End Sub

    <Fact>
    Public Sub LargeFontOn58mmWithoutPriceMarksAReturn()
        Dim order = SampleOrder()
        ' RETURN_ITEM makes the ticket carry the return heading asserted below.
        order.PrintType = "RETURN_ITEM"
        Dim jobs = PrintJobs.Print(ReceiptQueue, PrinterType.Receipt, order, Sub(c)
                                                                                 c.PrinterWidth = 58
                                                                                 c.FontSize = FontSize.Large
                                                                             End Sub)

        Dim text As String = Receipt(jobs.Single())
        Assert.Contains("BUTSAALT", text)
        ' GS ! 0x10 doubles the character width for the Large font. At 58 mm that leaves a 24-dash
        ' rule.
        Assert.Contains(Chr(&H1D) & "!" & Chr(&H10), text)
        ' Without a price, the item line is "-", the name padded to 12, and the quantity, ending
        ' in a line feed.
        Assert.Contains($"-{"Buuz".PadRight(12)}  2x" & vbLf, text)
        Assert.DoesNotContain("1,500", text)
        ' The separator ends with CR LF, while item lines end with LF alone.
        Assert.Contains(New String("-"c, 24) & vbCrLf, text)
    End Sub

    <Fact>
    Public Sub LongNamesWrapUnderTheNameColumn()
        Dim order = SampleOrder()
        order.Items(0).Name = "Хуушуур шарсан төмстэй"
        order.Items(1).Name = "Шоколадтайбялуу"
        Dim jobs = PrintJobs.Print(ReceiptQueue, PrinterType.Kitchen, order, Sub(c)
                                                                                 c.PrinterWidth = 58
                                                                                 c.WithPrice = True
                                                                             End Sub)

        Dim text As String = Receipt(jobs.Single())
        ' At 58 mm the name column is 15 wide and the price column 10. Only the first 15
        ' characters of the name sit beside the quantity and price.
        Assert.Contains($"- Khuushuur shars   2x {1500D.ToString("#,##0.00").PadLeft(10)}", text)
        ' The last word of the long name continues on a later line, indented by two spaces.
        Assert.Contains(Chr(0) & "  tomstei" & vbLf, text)
        ' A first word as wide as the name column stays beside its quantity and price.
        Assert.Contains($"- Shokoladtaibyal   1x {800D.ToString("#,##0.00").PadLeft(10)}", text)
    End Sub

    <Fact>
    Public Sub MultipleModePrintsOneTicketPerUnit()
        Dim jobs = PrintJobs.Print(ReceiptQueue, PrinterType.Kitchen, SampleOrder(), Sub(c)
                                                                                        c.Multiple = True
                                                                                        c.WithPrice = True
                                                                                    End Sub)

        ' Three units give three tickets, and each ticket ends with its own cut.
        Assert.Equal(3, jobs.Count)
        Assert.All(jobs, Sub(job) Assert.EndsWith(Cut, Receipt(job)))
        ' Each of the two Buuz tickets is for one unit.
        Assert.All(jobs.Take(2), Sub(job) Assert.Contains($"- {"Buuz".PadRight(25)}   1x {1500D.ToString("#,##0.00").PadLeft(15)}", Receipt(job)))
        ' Units print in item order, so the second ticket is still Бууз and only the third is Цай.
        Assert.DoesNotContain("Tsai", Receipt(jobs(1)))
        Assert.Contains("Tsai", Receipt(jobs(2)))
    End Sub
End Class
