' Lays out an order as a text ticket on a 58 mm or 80 mm roll printer through Pos.Printer, either
' as one ticket listing every item (PrintSingle) or as one ticket per unit of each item
' (PrintMultiple). Both paths build the same header fields, a column header row and separators,
' then item name lines, options and comments, and finish with a paper cut and PrintDocument. Every
' width comes from config.PrinterWidth and config.FontSize: the constructor reduces the width to
' 58 or 80, and the width helpers halve their values for large font, matching ApplyFontWidth's
' switch to DoubleWidth2. WrapText breaks item names and header fields to those widths before they
' are padded into columns.
Imports ValtaTro.Pos

Public Class ReceiptPrinter
    Inherits BasePrinter

    Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(ReceiptPrinter).ToString())

    ''' <summary>
    ''' Column widths in characters: the MIN values are used for 58 mm paper and the MAX values for
    ''' 80 mm, before any large-font halving.
    ''' </summary>
    Private Const MIN_NAME_WIDTH As Integer = 15
    Private Const MAX_NAME_WIDTH As Integer = 25
    Private Const QTY_WIDTH As Integer = 3
    Private Const MIN_PRICE_WIDTH As Integer = 10
    Private Const MAX_PRICE_WIDTH As Integer = 15

    Public Sub New(config As Config, order As Order)
        MyBase.New(config, order)

        ' Any width other than 58 or 80 is logged and replaced by 80 on the config, so every later
        ' check can treat "not 58" as 80 mm.
        If config.PrinterWidth <> 58 AndAlso config.PrinterWidth <> 80 Then
            logger.Warn($"Unsupported printer width {config.PrinterWidth}mm, defaulting to 80mm")
            config.PrinterWidth = 80
        End If
    End Sub

    ''' <summary>
    ''' Returns character widths for the name, quantity and price columns: 58 mm gives (15, 3, 10)
    ''' and 80 mm gives (25, 3, 15). Large font halves name and price with integer division, e.g. 80
    ''' mm large gives (12, 3, 7), while quantity stays 3.
    ''' </summary>
    Private Function GetColumnWidths() As (nameWidth As Integer, qtyWidth As Integer, priceWidth As Integer)
        Dim baseWidths As (nameWidth As Integer, qtyWidth As Integer, priceWidth As Integer)

        If config.PrinterWidth = 58 Then
            baseWidths = (MIN_NAME_WIDTH, QTY_WIDTH, MIN_PRICE_WIDTH)
        Else
            baseWidths = (MAX_NAME_WIDTH, QTY_WIDTH, MAX_PRICE_WIDTH)
        End If

        If config.FontSize = FontSize.Large Then
            Return (baseWidths.nameWidth \ 2, baseWidths.qtyWidth, baseWidths.priceWidth \ 2)
        End If

        Return baseWidths
    End Function

    ''' <summary>
    ''' Width used to split item comments: 30 or 50 characters by paper width, halved to 15 or 25
    ''' for large font.
    ''' </summary>
    Private Function GetCommentWidth() As Integer
        Dim baseWidth As Integer

        If config.PrinterWidth = 58 Then
            baseWidth = 30
        Else
            baseWidth = 50
        End If

        If config.FontSize = FontSize.Large Then
            Return baseWidth \ 2
        End If

        Return baseWidth
    End Function

    ''' <summary>
    ''' Formats with thousands separators and two decimals, right-aligned in width; a longer result
    ''' is not cut, so a very large price pushes the line past its column.
    ''' </summary>
    Private Function FormatPrice(ByVal price As Decimal, ByVal width As Integer) As String
        Return price.ToString("#,##0.00").PadLeft(width)
    End Function

    Private Function FormatQuantity(ByVal qty As Integer, ByVal width As Integer) As String
        Return qty.ToString().PadLeft(width)
    End Function

    ''' <summary>
    ''' Item lines always use Fonts.Font4 regardless of config.FontSize; large font shows only
    ''' through line height, ApplyFontWidth and the halved widths.
    ''' </summary>
    Private Function GetFontSize() As Pos.Fonts
        Return Fonts.Font4
    End Function

    ''' <summary>
    ''' Line height passed to SetLineHeight: 30 for large font, 20 otherwise.
    ''' </summary>
    Private Function GetLineHeight() As Byte
        If config.FontSize = FontSize.Large Then Return 30
        Return 20
    End Function

    Private Sub ApplyFontWidth(ByVal printer As Pos.Printer)
        If config.FontSize = FontSize.Large Then
            printer.DoubleWidth2()
        Else
            printer.NormalWidth()
        End If
    End Sub

    ''' <summary>
    ''' Maximum characters per header line before wrapping: 32 on 58 mm, 48 on 80 mm, halved to 16
    ''' or 24 for large font.
    ''' </summary>
    Private Function GetHeaderLineWidth() As Integer
        Dim baseWidth As Integer

        If config.PrinterWidth = 58 Then
            baseWidth = 32
        Else
            baseWidth = 48
        End If

        If config.FontSize = FontSize.Large Then
            Return baseWidth \ 2
        End If

        Return baseWidth
    End Function

    ''' <summary>
    ''' Prints label and value joined as one bold line, or as several bold lines from WrapText when
    ''' longer than GetHeaderLineWidth. The label wraps together with the value: "Order No:" plus a
    ''' 10-digit number is 19 characters, which fits 24 but at 16 becomes "Order" and "No:" followed
    ''' by the number.
    ''' </summary>
    Private Sub PrintHeaderField(ByVal printer As Pos.Printer, label As String, value As String)
        Dim fullText = label & value
        Dim maxWidth = GetHeaderLineWidth()
        logger.Info($"Header field: '{fullText}' (length: {fullText.Length}, maxWidth: {maxWidth})")

        If fullText.Length <= maxWidth Then
            logger.Info($"Header field fits on one line: '{fullText}'")
            printer.BoldMode(fullText)
        Else
            logger.Info($"Header field needs wrapping: '{fullText}'")
            Dim wrappedLines = WrapText(fullText, maxWidth)
            logger.Info($"Wrapped into {wrappedLines.Count} lines")
            For Each wrappedLine In wrappedLines
                logger.Info($"Wrapped line: '{wrappedLine}'")
                printer.BoldMode(wrappedLine)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a dash line ending in vbCrLf. On 58 mm the length is fixed at 32, or 24 for large
    ''' font; on 80 mm it is the three column widths plus two spacing characters, e.g. 25 + 3 + 15 +
    ''' 2 = 45, or 12 + 3 + 7 + 2 = 24 for large font.
    ''' </summary>
    Private Function GenerateSeparatorLine(columnWidths As (nameWidth As Integer, qtyWidth As Integer, priceWidth As Integer), withPrice As Boolean) As String
        Dim totalWidth As Integer

        If config.PrinterWidth = 58 Then
            If config.FontSize = FontSize.Large Then
                totalWidth = 24
            Else
                totalWidth = 32
            End If
        Else
            If withPrice Then
                totalWidth = columnWidths.nameWidth + columnWidths.qtyWidth + 1 + 1 + columnWidths.priceWidth
            Else
                totalWidth = columnWidths.nameWidth + columnWidths.priceWidth + 1 + 1 + columnWidths.qtyWidth
            End If

            If totalWidth < 0 Then totalWidth = 0
        End If

        Return New String("-"c, totalWidth) & vbCrLf
    End Function

    ''' <summary>
    ''' Greedy word wrap on single spaces: a word joins the current line while the result stays
    ''' within width, otherwise the line is emitted and the word starts the next one. Example at
    ''' width 15: "Chicken fried rice special" gives "Chicken fried" (13) and "rice special" (12),
    ''' since adding "rice" to the first would make 18. An empty text returns an empty list.
    ''' </summary>
    Private Function WrapText(ByVal text As String, ByVal width As Integer) As List(Of String)
        Dim wrappedLines As New List(Of String)
        Dim words As String() = text.Split(" "c)
        Dim currentLine As String = ""

        For Each word As String In words
            ' The first word of a line is always taken, so a word longer than width is kept whole
            ' on its own line instead of producing an empty line.
            If currentLine = "" OrElse (currentLine & " " & word).Length <= width Then
                currentLine &= If(currentLine = "", "", " ") & word
            Else
                wrappedLines.Add(currentLine)
                currentLine = word
            End If
        Next

        If currentLine <> "" Then
            wrappedLines.Add(currentLine)
        End If

        Return wrappedLines
    End Function


    ''' <summary>
    ''' Prints one ticket for the whole order, with each item's quantity on its first name line. Any
    ''' exception is logged and rethrown, so the caller sees the failure, and the ticket is only
    ''' sent if PrintDocument is reached.
    ''' </summary>
    Protected Overrides Sub PrintSingle()
        Try
            logger.Info($"Receipt printer - Width: {config.PrinterWidth}mm, FontSize: {config.FontSize}")

            ' A new Pos.Printer per ticket, addressed by config.Printer, tagged with the order
            ' number and given the IBM860 code page.
            Dim printer As New Pos.Printer(config.Printer, order.Number, "IBM860")
            Dim columnWidths = GetColumnWidths()
            Dim lineNumber = 0

            With printer
                .SetLineHeight(GetLineHeight())
                .AlignCenter()
                .BoldMode("")
                ApplyFontWidth(printer)
                ' RETURN_ITEM orders get the extra BUTSAALT line at the top; a null PrintType is
                ' handled as a normal order.
                If order.PrintType IsNot Nothing AndAlso order.PrintType.Equals("RETURN_ITEM") Then
                    .NewLines(2)
                    .Append("BUTSAALT")
                End If
                .NewLines(2)
                ' On 58 mm alignment switches to left before the order number; on 80 mm the order
                ' number is still printed centered, and left alignment starts after it.
                If config.PrinterWidth = 58 Then
                    .AlignLeft()
                    PrintHeaderField(printer, "Order No:", order.Number)
                Else
                    PrintHeaderField(printer, "Order No:", order.Number)
                    .AlignLeft()
                End If
                .NewLines(2)
                ' The delivery date is appended after " - " only when present; table and waiter
                ' lines are skipped entirely when empty.
                PrintHeaderField(printer, "Type   : ", Utils.ToMongolianType(order.Type) + IIf(String.IsNullOrEmpty(order.DeliveryDate), "", " - " & order.DeliveryDate))
                If Not String.IsNullOrEmpty(order.TableName) Then PrintHeaderField(printer, "Table  : ", Utils.NVL(Utils.ToLatin(Utils.ToAnsii(order.TableName)), " "))
                If Not String.IsNullOrEmpty(order.Waiter) Then PrintHeaderField(printer, "Waiter : ", Utils.NVL(Utils.ToLatin(Utils.ToAnsii(order.Waiter)), " "))
                PrintHeaderField(printer, "Date   : ", order.CreatedAt.ToLocalTime().ToString("yyyy.MM.dd HH:mm"))
                .NewLine()

                ' Header columns line up with item lines: the header is 2 + name + 2 + qty + 1 +
                ' price characters, and an item line is "- " + name + " " + qty + "x " + price,
                ' the same total. Without prices the name column takes in the price width, e.g. 25
                ' + 15 = 40 on 80 mm.
                If config.WithPrice Then
                    .BoldMode($"  {"Name".PadRight(columnWidths.nameWidth)}  {"Qty".PadLeft(columnWidths.qtyWidth)} {"Price".PadLeft(columnWidths.priceWidth)}")
                Else
                    .BoldMode($"  {"Name".PadRight(columnWidths.nameWidth + columnWidths.priceWidth)}{"Qty".PadLeft(columnWidths.qtyWidth)}")
                End If
                .Append(GenerateSeparatorLine(columnWidths, config.WithPrice))

                For Each Item As OrderItem In order.Items
                    lineNumber += 1

                    If config.WithPrice Then
                        ' Only the first wrapped line carries quantity and price; continuation
                        ' lines are indented two spaces under the name. An item with an empty name
                        ' yields no lines, so its quantity and price are not printed either.
                        Dim wrappedNameLines = WrapText(Item.Name, columnWidths.nameWidth)
                        For i = 0 To wrappedNameLines.Count - 1
                            If i = 0 Then
                                .Font($"- {Utils.ForPrint(wrappedNameLines(i), columnWidths.nameWidth)} {FormatQuantity(Item.Quantity, columnWidths.qtyWidth)}x {FormatPrice(Item.Price, columnWidths.priceWidth)}", GetFontSize())
                            Else
                                .Font($"  {Utils.ForPrintWrapped(wrappedNameLines(i), columnWidths.nameWidth)}", GetFontSize())
                            End If
                        Next
                    Else
                        Dim wrappedNameLines = WrapText(Item.Name, columnWidths.nameWidth + columnWidths.priceWidth)
                        For i = 0 To wrappedNameLines.Count - 1
                            If i = 0 Then
                                .Font($"-{Utils.ForPrint(wrappedNameLines(i), columnWidths.nameWidth + columnWidths.priceWidth)}{FormatQuantity(Item.Quantity, columnWidths.qtyWidth)}x", GetFontSize())
                            Else
                                .Font($"  {Utils.ForPrintWrapped(wrappedNameLines(i), columnWidths.nameWidth + columnWidths.priceWidth)}", GetFontSize())
                            End If
                        Next
                    End If


                    ' Options and comments are printed under their own item; comments are split at
                    ' GetCommentWidth and each piece is prefixed with " - ".
                    For Each option_item As String In Item.Options
                        .Font("   - " & Utils.Capitalize(Utils.ToLatin(Utils.ToAnsii(option_item))), Fonts.Font4)
                    Next

                    If Not String.IsNullOrEmpty(Item.Comment) Then
                        Dim comment = Utils.ToLatin(Utils.ToAnsii(Item.Comment))
                        Dim commentLines = GetLines(comment, GetCommentWidth())
                        For Each line In commentLines
                            .Font(" - " & line, Fonts.Font4)
                        Next
                    End If
                Next

                .Append(GenerateSeparatorLine(columnWidths, config.WithPrice))
                .NewLines(4)
                .FullPaperCut()
                .PrintDocument()
            End With
        Catch ex As Exception
            logger.Error($"Error printing receipt: {ex.Message}", ex)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Prints a separate ticket for every unit: an item with Quantity 3 gives three tickets, each
    ''' showing quantity 1 and the unit price, and an item with Quantity 0 or less gives none. Each
    ''' ticket repeats the full header, with the order number always centered, and gets its own
    ''' Pos.Printer, cut and PrintDocument. If one ticket throws, the earlier ones have already been
    ''' sent and the rest are skipped.
    ''' </summary>
    Protected Overrides Sub PrintMultiple()
        Try
            logger.Info($"Receipt printer - Multiple - Width: {config.PrinterWidth}mm, FontSize: {config.FontSize}")

            Dim columnWidths = GetColumnWidths()

            For Each Item As OrderItem In order.Items
                For i As Integer = 1 To Item.Quantity
                    Dim printer As New Pos.Printer(config.Printer, order.Number, "IBM860")

                    With printer
                        .SetLineHeight(GetLineHeight())
                        .AlignCenter()
                        .BoldMode("")
                        ApplyFontWidth(printer)
                        If order.PrintType IsNot Nothing AndAlso order.PrintType.Equals("RETURN_ITEM") Then
                            .NewLines(2)
                            .Append("BUTSAALT")
                        End If
                        .NewLines(2)
                        PrintHeaderField(printer, "Order No:", order.Number)
                        .AlignLeft()
                        .NewLines(2)
                        PrintHeaderField(printer, "Type   : ", Utils.ToMongolianType(order.Type) + IIf(String.IsNullOrEmpty(order.DeliveryDate), "", " - " & order.DeliveryDate))
                        If Not String.IsNullOrEmpty(order.TableName) Then PrintHeaderField(printer, "Table  : ", Utils.NVL(Utils.ToLatin(Utils.ToAnsii(order.TableName)), " "))
                        If Not String.IsNullOrEmpty(order.Waiter) Then PrintHeaderField(printer, "Waiter : ", Utils.NVL(Utils.ToLatin(Utils.ToAnsii(order.Waiter)), " "))
                        PrintHeaderField(printer, "Date   : ", order.CreatedAt.ToLocalTime().ToString("yyyy.MM.dd HH:mm"))
                        .NewLine()

                        If config.WithPrice Then
                            .BoldMode($"  {"Name".PadRight(columnWidths.nameWidth)}  {"Qty".PadLeft(columnWidths.qtyWidth)} {"Price".PadLeft(columnWidths.priceWidth)}")
                        Else
                            .BoldMode($"  {"Name".PadRight(columnWidths.nameWidth + columnWidths.priceWidth)}{"Qty".PadLeft(columnWidths.qtyWidth)}")
                        End If
                        .Append(GenerateSeparatorLine(columnWidths, config.WithPrice))

                        If config.WithPrice Then
                            Dim wrappedNameLines = WrapText(Item.Name, columnWidths.nameWidth)
                            For j = 0 To wrappedNameLines.Count - 1
                                If j = 0 Then
                                    .Font($"- {Utils.ForPrint(wrappedNameLines(j), columnWidths.nameWidth)} {FormatQuantity(1, columnWidths.qtyWidth)}x {FormatPrice(Item.Price, columnWidths.priceWidth)}", GetFontSize())
                                Else
                                    .Font($"  {Utils.ForPrintWrapped(wrappedNameLines(j), columnWidths.nameWidth)}", GetFontSize())
                                End If
                            Next
                        Else
                            Dim wrappedNameLines = WrapText(Item.Name, columnWidths.nameWidth + columnWidths.priceWidth)
                            For j = 0 To wrappedNameLines.Count - 1
                                If j = 0 Then
                                    .Font($"-{Utils.ForPrint(wrappedNameLines(j), columnWidths.nameWidth + columnWidths.priceWidth)}{FormatQuantity(1, columnWidths.qtyWidth)}x", GetFontSize())
                                Else
                                    .Font($"  {Utils.ForPrintWrapped(wrappedNameLines(j), columnWidths.nameWidth + columnWidths.priceWidth)}", GetFontSize())
                                End If
                            Next
                        End If

                        For Each option_item As String In Item.Options
                            .Font("   - " & Utils.Capitalize(Utils.ToLatin(Utils.ToAnsii(option_item))), Fonts.Font4)
                        Next

                        If Not String.IsNullOrEmpty(Item.Comment) Then
                            Dim comment = Utils.ToLatin(Utils.ToAnsii(Item.Comment))
                            Dim commentLines = GetLines(comment, GetCommentWidth())
                            For Each line In commentLines
                                .Font(" - " & line, Fonts.Font4)
                            Next
                        End If

                        .Append(GenerateSeparatorLine(columnWidths, config.WithPrice))
                        .NewLines(4)
                        .FullPaperCut()
                        .PrintDocument()
                    End With
                Next
            Next
        Catch ex As Exception
            logger.Error($"Error printing multiple receipts: {ex.Message}", ex)
            Throw
        End Try
    End Sub
End Class
