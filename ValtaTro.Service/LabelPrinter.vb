' Two label printers for orders, each drawing through its own PrintPage handler. PrintSingle
' prints one label holding every item. PrintMultiple prints one label per unit: before each Print
' it puts a Quantity 1 copy of the item into the inherited items field, so the handler draws only
' that copy. LabelPrinterWithCode adds item codes, the table name and an n/total counter, kept in
' two fields that are set before printing starts. Both classes choose paper by the configured
' PaperSize name and wrap text by measured width.
Imports System.Drawing.Printing

''' <summary>
''' Label layout: an optional return header, the order number, each item with its options and
''' comment, then the print time.
''' </summary>
Public Class LabelPrinter
    Inherits BasePrinter
    Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(LabelPrinter).ToString())

    Public Sub New(config As Config, order As Order)
        MyBase.New(config, order)
    End Sub

    ''' <summary>
    ''' Prints the whole order as one document; items is still order.Items here, so each line shows
    ''' the item's full quantity.
    ''' </summary>
    Protected Overrides Sub PrintSingle()
        logger.Info("Label printer")
        Dim printDocument = New PrintDocument

        printDocument.PrinterSettings.PrinterName = config.Printer
        printDocument.DefaultPageSettings.PaperSize = GetPageSize(printDocument, config)
        ' The handler is attached before Print raises PrintPage; it never sets HasMorePages, so
        ' each document is one page.
        AddHandler printDocument.PrintPage, AddressOf PrintPage
        printDocument.Print()
    End Sub

    Protected Overrides Sub PrintMultiple()
        logger.Info("Label printer - Multiple")
        ' Items with quantities 2 and 1, for example, give three separate print jobs of one label
        ' each.
        For Each item As OrderItem In order.Items
            For i As Integer = 1 To item.Quantity
                ' Code is not copied here, because this layout never prints codes.
                Dim printItem As OrderItem = New OrderItem() With {
                    .Name = item.Name,
                    .Quantity = 1,
                    .Price = item.Price,
                    .Kitchen = item.Kitchen,
                    .Categories = item.Categories,
                    .Options = item.Options,
                    .Comment = item.Comment
                }
                ' Replacing items rather than order.Items leaves the outer loop's enumeration
                ' untouched, while PrintPage sees only this one copy.
                items = New List(Of OrderItem) From {printItem}

                Dim printDocument = New PrintDocument
                printDocument.PrinterSettings.PrinterName = config.Printer


                printDocument.DefaultPageSettings.PaperSize = GetPageSize(printDocument, config)
                ' Logs every size the printer offers and the one chosen, which helps match
                ' config.PaperSize to a real paper name.
                For Each size As PaperSize In printDocument.PrinterSettings.PaperSizes
                    logger.Info($"Paper size : {size.PaperName} - {size.Width}x{size.Height} ")
                Next
                logger.Info($"Default paper size : {printDocument.DefaultPageSettings.PaperSize.PaperName} - {printDocument.DefaultPageSettings.PaperSize.Width}x{printDocument.DefaultPageSettings.PaperSize.Height} ")
                AddHandler printDocument.PrintPage, AddressOf PrintPage
                printDocument.Print()
            Next
        Next
    End Sub


    ''' <summary>
    ''' Draws top-down from the printable area's corner, advancing y by a fixed 15 for header lines
    ''' and by measured heights for wrapped item text.
    ''' </summary>
    Private Sub PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        ' PrintableArea is in hundredths of an inch and is rounded here to whole units. Under Mono
        ' it is empty, and the page's width stands in.
        Dim maxWidth As Integer = e.PageSettings.PrintableArea.Width
        If maxWidth = 0 Then maxWidth = e.PageBounds.Width
        Dim x As Integer = e.PageSettings.PrintableArea.X
        Dim y As Integer = e.PageSettings.PrintableArea.Y
        Dim font As New Font("Arial", 7)

        ' Only the exact, case-sensitive "RETURN_ITEM" type adds the fixed header line; other
        ' types add nothing here.
        If order.PrintType IsNot Nothing Then
            If order.PrintType.Equals("RETURN_ITEM") Then
                g.DrawString("БУЦААЛТ", font, Brushes.Black, x, y)
                y += 15
            End If
        End If

        g.DrawString("Order No:" & GetNumber(order), font, Brushes.Black, x, y)
        y += 15
        ' Print the items in the order


        For Each item As OrderItem In items
            Dim itemText As String = $"{item.Quantity}x {item.Name}"
            y = DrawText(itemText, g, font, maxWidth, x, y)

            ' Options is enumerated without a null check, so every item needs a non-null Options
            ' collection.
            For Each [option] As String In item.Options
                Dim optionText As String = " + " & [option]
                y = DrawText(optionText, g, font, maxWidth, x, y)
            Next

            If Not String.IsNullOrEmpty(item.Comment) Then
                Dim commentText As String = " + " & item.Comment
                y = DrawText(commentText, g, font, maxWidth, x, y)
            End If

        Next

        ' A 5-unit gap separates the items from the print time, which is the last line.
        y += 5
        g.DrawString(Now.ToString("yyyy-MM-dd HH:mm"), font, Brushes.Black, x, y)
        font.Dispose()

    End Sub

    ''' <summary>
    ''' Picks the paper whose name equals config.PaperSize exactly. When nothing matches, or
    ''' PaperSize is unset, the printer's first listed size is used.
    ''' </summary>
    Private Function GetPageSize(printDocument As PrintDocument, config As Config) As PaperSize
        For Each size As PaperSize In printDocument.PrinterSettings.PaperSizes
            If size.PaperName = config.PaperSize Then
                Return size
            End If
        Next

        Return printDocument.PrinterSettings.PaperSizes(0)
    End Function

    ''' <summary>
    ''' Wraps text through GetTextLines and draws it line by line. It returns the y just below the
    ''' last line, so callers can chain calls.
    ''' </summary>
    Private Function DrawText(ByVal text As String, ByVal g As Graphics, ByVal font As Font, ByVal maxWidth As Integer, ByVal x As Integer, ByVal y As Integer) As Integer
        ' Get the lines of text that fit within the maximum width
        Dim lines As List(Of String) = GetTextLines(g, font, maxWidth, text)

        ' Draw each line of text and update the Y position
        For Each line As String In lines
            g.DrawString(line, font, Brushes.Black, x, y)
            ' MeasureString returns a Single height; assigning the sum back to the Integer y
            ' rounds it, so each line advances by a whole number of units.
            y += g.MeasureString(line, font).Height
        Next

        Return y
    End Function

    ''' <summary>
    ''' Wraps by characters, not words. Each character is appended and the line is measured again;
    ''' once it is wider than maxWidth - 10, the line is emitted, including the character that
    ''' crossed the limit. Empty text yields no lines, so nothing is drawn and y is unchanged.
    ''' </summary>
    Private Function GetTextLines(g As Graphics, font As Font, maxWidth As Integer, text As String) As List(Of String)
        ' Break the text into lines that fit within the maximum width
        Dim lines As List(Of String) = New List(Of String)()
        Dim currentLine As String = ""
        For Each c As Char In text
            currentLine &= c
            Dim lineWidth As Integer = g.MeasureString(currentLine, font).Width
            If lineWidth > maxWidth - 10 Then
                lines.Add(currentLine)
                currentLine = ""
            End If
        Next

        If currentLine.Length > 0 Then lines.Add(currentLine)

        Return lines
    End Function

End Class


''' <summary>
''' Code label variant: a header with the type, order number, optional table and print time; then
''' item codes between dashed rules, the items, and an n/total counter.
''' </summary>
Public Class LabelPrinterWithCode
    Inherits BasePrinter
    Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(LabelPrinter).ToString())

    ''' <summary>
    ''' Both counters are set by PrintSingle or PrintMultiple before each Print and are read by
    ''' PrintPage to draw the counter.
    ''' </summary>
    Private currentPrintNumber As Integer = 0
    Private totalPrints As Integer = 0

    Public Sub New(ByVal config As Config, ByVal order As Order)
        MyBase.New(config, order)
    End Sub

    ''' <summary>
    ''' Setting both counters to 1 hides the counter, since PrintPage draws it only when totalPrints
    ''' is above 1.
    ''' </summary>
    Protected Overrides Sub PrintSingle()
        logger.Info("Label printer")
        currentPrintNumber = 1
        totalPrints = 1
        Dim printDocument = New PrintDocument

        printDocument.PrinterSettings.PrinterName = config.Printer
        printDocument.DefaultPageSettings.PaperSize = GetPageSize(printDocument, config)
        AddHandler printDocument.PrintPage, AddressOf PrintPage
        printDocument.Print()
    End Sub

    Protected Overrides Sub PrintMultiple()
        logger.Info("Label printer - Multiple")

        ' totalPrints is the sum of all quantities and is counted before any label prints, so
        ' every label shows the final total.
        totalPrints = 0
        For Each item As OrderItem In Me.order.Items
            Me.totalPrints += item.Quantity
        Next
        currentPrintNumber = 0

        For Each item As OrderItem In Me.order.Items
            For i As Integer = 1 To item.Quantity
                ' The number is incremented before printing, so labels run from 1 to totalPrints;
                ' quantities 2 and 1 give 1/3, 2/3 and 3/3.
                currentPrintNumber += 1
                ' Unlike in LabelPrinter, the copy keeps Code, so the codes block can print.
                Dim printItem As New OrderItem() With {
                    .Name = item.Name,
                    .Quantity = 1,
                    .Price = item.Price,
                    .Kitchen = item.Kitchen,
                    .Categories = item.Categories,
                    .Options = item.Options,
                    .Comment = item.Comment,
                    .Code = item.Code
                }
                Me.items = New List(Of OrderItem) From {printItem}
                Dim printDocument As New PrintDocument

                printDocument.PrinterSettings.PrinterName = config.Printer
                printDocument.DefaultPageSettings.PaperSize = GetPageSize(printDocument, config)

                For Each size As PaperSize In printDocument.PrinterSettings.PaperSizes
                    logger.Info($"Paper size : {size.PaperName} - {size.Width}x{size.Height} ")
                Next

                logger.Info($"Default paper size : {printDocument.DefaultPageSettings.PaperSize.PaperName} - {printDocument.DefaultPageSettings.PaperSize.Width}x{printDocument.DefaultPageSettings.PaperSize.Height} ")
                AddHandler printDocument.PrintPage, AddressOf PrintPage
                printDocument.Print()
            Next
        Next
    End Sub

    ''' <summary>
    ''' The wrap width comes from the measured width of the dashed rule, not from the page, so text
    ''' wraps to the rule's length on any paper.
    ''' </summary>
    Private Sub PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        Dim font As New Font("Arial", 7)

        Dim boundaryLines As String = "------------------------------------"

        Dim maxWidth As Integer = g.MeasureString(boundaryLines, font).Width

        Dim x As Integer = e.PageSettings.PrintableArea.X
        Dim y As Integer = e.PageSettings.PrintableArea.Y

        ' Any non-empty type gets a header line: the fixed text for "RETURN_ITEM", and otherwise
        ' "Type: " followed by the type.
        If Not String.IsNullOrEmpty(order.PrintType) Then
            If order.PrintType.Equals("RETURN_ITEM") Then
                g.DrawString("БУЦААЛТ", font, Brushes.Black, x, y)
            Else
                g.DrawString("Type: " & order.PrintType, font, Brushes.Black, x, y)
            End If
            y += 15
        End If


        g.DrawString("Order No:" & GetNumber(order), font, Brushes.Black, x, y)
        y += 15
        If Not String.IsNullOrEmpty(order.TableName) Then
            g.DrawString("Table: " & order.TableName, font, Brushes.Black, x, y)
            y += 15
        End If
        g.DrawString("Date: " & Now.ToString("yyyy-MM-dd HH:mm"), font, Brushes.Black, x, y)
        y += 15


        ' The codes block and its two rules appear only if some item has a non-empty Code; items
        ' without a code are skipped inside the block.
        If items.Any(Function(item As OrderItem) Not String.IsNullOrEmpty(item.Code)) Then
            g.DrawString(boundaryLines, font, Brushes.Black, x, y)
            y += 15

            For Each item As OrderItem In items
                If Not String.IsNullOrEmpty(item.Code) Then y = DrawText(item.Code, g, font, maxWidth, x, y)
            Next

            y += 5
            g.DrawString(boundaryLines, font, Brushes.Black, x, y)
            y += 15
        End If

        For Each item As OrderItem In items
            Dim itemText As String = $"{item.Quantity}x {item.Name}"
            y = DrawText(itemText, g, font, maxWidth, x, y)

            For Each [option] As String In item.Options
                Dim optionText As String = " + " & [option]
                y = DrawText(optionText, g, font, maxWidth, x, y)
            Next

            If Not String.IsNullOrEmpty(item.Comment) Then
                Dim commentText As String = " + " & item.Comment
                y = DrawText(commentText, g, font, maxWidth, x, y)
            End If

        Next

        y += 5


        ' The counter is drawn after the items, and only for multi-label runs; the leading spaces
        ' push it to the right of x.
        If Me.totalPrints > 1 Then
            g.DrawString($"          {Me.currentPrintNumber}/{Me.totalPrints}", font, Brushes.Black, x, y)
        End If
        font.Dispose()

    End Sub

    Private Function GetPageSize(printDocument As PrintDocument, config As Config) As PaperSize
        For Each size As PaperSize In printDocument.PrinterSettings.PaperSizes
            If size.PaperName = config.PaperSize Then
                Return size
            End If
        Next

        Return printDocument.PrinterSettings.PaperSizes(0)
    End Function

    Private Function DrawText(ByVal text As String, ByVal g As Graphics, ByVal font As Font, ByVal maxWidth As Integer, ByVal x As Integer, ByVal y As Integer) As Integer
        ' Get the lines of text that fit within the maximum width
        Dim lines As List(Of String) = GetTextLines(g, font, maxWidth, text)

        ' Draw each line of text and update the Y position
        For Each line As String In lines
            g.DrawString(line, font, Brushes.Black, x, y)
            y += g.MeasureString(line, font).Height
        Next

        Return y
    End Function

    ''' <summary>
    ''' Same character-by-character wrap as in LabelPrinter, measured here against the rule's width
    ''' minus 10.
    ''' </summary>
    Private Function GetTextLines(g As Graphics, font As Font, maxWidth As Integer, text As String) As List(Of String)
        ' Break the text into lines that fit within the maximum width
        Dim lines As List(Of String) = New List(Of String)()
        Dim currentLine As String = ""
        For Each c As Char In text
            currentLine &= c
            Dim lineWidth As Integer = g.MeasureString(currentLine, font).Width
            If lineWidth > maxWidth - 10 Then
                lines.Add(currentLine)
                currentLine = ""
            End If
        Next

        If currentLine.Length > 0 Then lines.Add(currentLine)

        Return lines
    End Function

End Class
