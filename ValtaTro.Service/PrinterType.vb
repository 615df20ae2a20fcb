''' <summary>
''' Normal is the dialog's default. Kitchen prints like Receipt, Offline like Label and Provisional
''' like LabelWithCode (PrinterFactory).
''' </summary>
Public Enum PrinterType
    Normal
    Label
    LabelWithCode
    Receipt
    Kitchen
    Offline
    Provisional
End Enum

Public Enum FontSize
    Normal
    Large
End Enum
