Imports ValtaTro.Pos

''' <summary>
''' Any printer type other than Label, LabelWithCode or Receipt, including unrecognized values,
''' gets the normal printer.
''' </summary>
Public Class PrinterFactory
    Public Shared Function Create(config As Config, order As Order) As BasePrinter
        Select Case config.Type
            Case PrinterType.Label
                Return New LabelPrinter(config, order)
            Case PrinterType.LabelWithCode
                Return New LabelPrinterWithCode(config, order)
            Case PrinterType.Receipt
                Return New ReceiptPrinter(config, order)
            Case Else
                Return New NormalPrinter(config, order)
        End Select
    End Function
End Class
