''' <summary>
''' Kitchen prints like Receipt, Offline like Label and Provisional like LabelWithCode. Any other
''' printer type, including unrecognized values, gets the normal printer.
''' </summary>
Public Class PrinterFactory
    Public Shared Function Create(config As Config, order As Order) As BasePrinter
        Select Case config.Type
            Case PrinterType.Label, PrinterType.Offline
                Return New LabelPrinter(config, order)
            Case PrinterType.LabelWithCode, PrinterType.Provisional
                Return New LabelPrinterWithCode(config, order)
            Case PrinterType.Receipt, PrinterType.Kitchen
                Return New ReceiptPrinter(config, order)
            Case Else
                Return New NormalPrinter(config, order)
        End Select
    End Function
End Class
