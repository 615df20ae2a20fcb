' Prints orders as plain text lists on the printer's default page: the order number, then numbered
' item lines with quantity and price, each followed by its options and its wrapped comment.
' PrintMultiple, like the label printers, prints one page per unit by replacing items with a
' single Quantity 1 copy.
Imports System.Drawing.Printing

Public Class NormalPrinter
    Inherits BasePrinter

    Private Shared ReadOnly logger As log4net.ILog = log4net.LogManager.GetLogger(GetType(NormalPrinter).ToString())

    Public Sub New(config As Config, order As Order)
        MyBase.New(config, order)
    End Sub

    ''' <summary>
    ''' No paper size is set here, so the printer's default page settings apply.
    ''' </summary>
    Protected Overrides Sub PrintSingle()
        logger.Info("Normal printer")
        Dim printDocument = New PrintDocument

        printDocument.PrinterSettings.PrinterName = config.Printer
        AddHandler printDocument.PrintPage, AddressOf PrintPage

        printDocument.Print()
    End Sub

    Protected Overrides Sub PrintMultiple()
        logger.Info("Normal printer - Multiple")
        For Each item As OrderItem In order.Items
            For i As Integer = 1 To item.Quantity
                Dim printItem As OrderItem = New OrderItem() With {
                    .Name = item.Name,
                    .Quantity = 1,
                    .Price = item.Price,
                    .Kitchen = item.Kitchen,
                    .Categories = item.Categories,
                    .Options = item.Options,
                    .Comment = item.Comment
                }
                items = New List(Of OrderItem) From {printItem}
                Dim printDocument = New PrintDocument
                printDocument.PrinterSettings.PrinterName = config.Printer
                AddHandler printDocument.PrintPage, AddressOf PrintPage

                printDocument.Print()
            Next
        Next
    End Sub

    Private Sub PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim g As Graphics = e.Graphics
        ' y is the position in page units, starting 10 from the top. The header steps 20
        ' and item lines step 15.
        Dim y As Integer = 10
        Dim font As New Font("Arial", 8)

        If order.PrintType IsNot Nothing Then
            If order.PrintType.Equals("RETURN_ITEM") Then
                g.DrawString("БУЦААЛТ", font, Brushes.Black, 5, y)
                y += 20
            End If

        End If

        ' Unlike the label printers, this prints the full order.Number rather than GetNumber's
        ' shortened form.
        g.DrawString("Order No:" + order.Number, font, Brushes.Black, 5, y)
        y += 20
        Dim num As Integer = 0
        For Each item As OrderItem In items
            num = num + 1
            ' Each line holds: the running number, the name through Utils.ForPrintItem with 20,
            ' the quantity padded to 3 and followed by "x", and the price formatted as #,##0.00
            ' padded to 15. With the current culture's separators, price 1234.5 prints as
            ' "1,234.50" after seven spaces.
            Dim line As String = $"{num} {Utils.ForPrintItem(item.Name, 20)} {item.Quantity.ToString().PadLeft(3, " "c)}x {item.Price.ToString("#,##0.00").PadLeft(15, " "c)}"
            g.DrawString(line, font, Brushes.Black, 5, y)
            y += 15
            For Each [option] As String In item.Options
                g.DrawString(" - " & [option], font, Brushes.Black, 5, y)
                y += 15
            Next

            If Not String.IsNullOrEmpty(item.Comment) Then
                ' Comments wrap by words to 50 characters through GetLines, and each line gets the
                ' same prefix as an option.
                Dim lines = GetLines(item.Comment, 50)
                For Each commentLine As String In lines
                    g.DrawString(" - " & commentLine, font, Brushes.Black, 5, y)
                    y += 15
                Next
            End If

        Next
        font.Dispose()
    End Sub
End Class
